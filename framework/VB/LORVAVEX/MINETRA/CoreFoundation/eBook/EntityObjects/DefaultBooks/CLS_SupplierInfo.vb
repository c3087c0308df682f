Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>Un proveedor (libro predeterminado de proveedores).</summary>
    Public Class CLS_SupplierInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property RFC As String
        Public Property RazonSocial As String
#End Region

    End Class

End Namespace

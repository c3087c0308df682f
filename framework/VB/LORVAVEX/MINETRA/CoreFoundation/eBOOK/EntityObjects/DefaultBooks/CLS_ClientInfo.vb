Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.DefaultBooks

    ''' <summary>Un cliente (libro predeterminado de clientes).</summary>
    Public Class CLS_ClientInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property RFC As String
        Public Property RazonSocial As String
#End Region

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    ''' <summary>Valores fijos de los libros de comprobantes.</summary>
    Public NotInheritable Class Variables

        Private Sub New()
        End Sub

        ''' <summary>Origen de un comprobante.</summary>
        Public Const ORIGENCOMPROBANTE_CLIENTE As String = "CLIENTE"
        Public Const ORIGENCOMPROBANTE_PROVEEDOR As String = "PROVEEDOR"
        Public Const ORIGENCOMPROBANTE_ERP As String = "ERP"

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    Public Class CLS_gTipoComprobante

    End Class

End Namespace

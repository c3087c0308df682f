Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    Public Class CLS_gOrigen

    End Class

End Namespace

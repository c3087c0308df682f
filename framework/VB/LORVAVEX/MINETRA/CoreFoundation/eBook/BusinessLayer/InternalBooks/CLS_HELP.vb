Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_HELP

    End Class

End Namespace

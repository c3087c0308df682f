Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    Public Class CLS_FileAttach

    End Class

End Namespace

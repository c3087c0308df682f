Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_AppExtAssemblyBookConfig

    End Class

End Namespace

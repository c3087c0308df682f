Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    Public Class CLS_CompaniaBAL

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_ReportBAL

    End Class

End Namespace

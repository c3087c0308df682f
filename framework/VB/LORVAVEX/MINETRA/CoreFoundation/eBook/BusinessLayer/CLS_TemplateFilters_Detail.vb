Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    Public Class CLS_TemplateFilters_Detail

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    Public Class CLS_EmployeeBAL

    End Class

End Namespace

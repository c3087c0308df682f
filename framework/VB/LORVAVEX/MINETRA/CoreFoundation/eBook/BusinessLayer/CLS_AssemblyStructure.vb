Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    Public Class CLS_AssemblyStructure

    End Class

End Namespace

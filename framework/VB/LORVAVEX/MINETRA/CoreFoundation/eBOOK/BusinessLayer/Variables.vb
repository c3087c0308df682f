Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    Public Class Variables

    End Class

End Namespace

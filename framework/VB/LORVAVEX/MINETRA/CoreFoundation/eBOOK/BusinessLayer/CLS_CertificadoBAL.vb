Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    Public Class CLS_CertificadoBAL

    End Class

End Namespace

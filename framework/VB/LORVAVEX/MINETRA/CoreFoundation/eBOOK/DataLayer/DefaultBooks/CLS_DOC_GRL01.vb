Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks

    Public Class CLS_DOC_GRL01

    End Class

End Namespace

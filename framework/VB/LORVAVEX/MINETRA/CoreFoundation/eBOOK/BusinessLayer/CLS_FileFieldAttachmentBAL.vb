Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    Public Class CLS_FileFieldAttachmentBAL

    End Class

End Namespace

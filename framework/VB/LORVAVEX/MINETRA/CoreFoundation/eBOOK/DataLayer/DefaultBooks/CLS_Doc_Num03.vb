Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks

    Public Class CLS_Doc_Num03

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The licence business object the licence screens create. Every licence question goes to the
    ''' licence server through CLS_LicenseServiceProxy; this class adds nothing to it.
    ''' </summary>
    Public Class CLS_License
    End Class

End Namespace

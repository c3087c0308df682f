Namespace LORVAVEX.MINETRA.WinForms.Common

    ''' <summary>
    ''' Check-mark selection of grid rows. The product windows declare one and never create it, so
    ''' it holds nothing yet.
    ''' </summary>
    Public Class GridCheckMarksSelection
    End Class

End Namespace

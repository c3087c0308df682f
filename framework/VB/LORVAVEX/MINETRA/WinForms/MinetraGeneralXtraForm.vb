Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' The base of the program's plain windows: a status line (form, user, version and the program
    ''' message). bStart is True until the window's first activation has run; bEnableEvents is the
    ''' window-wide re-entrancy flag its handlers clear while they work.
    ''' </summary>
    Public Class MinetraGeneralXtraForm
        Inherits DevExpress.XtraEditors.XtraForm

        Public bStart As Boolean = True
        Public bEnableEvents As Boolean = True

        Protected Friend WithEvents StatusMinetraXtraStatusBar As MinetraXtraStatusBar

        Public Sub New()
            Me.StatusMinetraXtraStatusBar = New MinetraXtraStatusBar() With {.Name = "StatusMinetraXtraStatusBar", .Dock = DockStyle.Bottom}
            Me.Controls.Add(Me.StatusMinetraXtraStatusBar)
        End Sub

        Public Sub SetProgramMessage(ByVal Message As String)
            Me.StatusMinetraXtraStatusBar.ProgramMessage = Message
        End Sub

    End Class

End Namespace

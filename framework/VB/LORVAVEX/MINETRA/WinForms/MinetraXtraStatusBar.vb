Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>The status line of MinetraGeneralXtraForm: the program message, the form, the user and the version.</summary>
    Public Class MinetraXtraStatusBar
        Inherits StatusStrip

        Private ReadOnly MessageLabel As New ToolStripStatusLabel() With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly FormNameLabel As New ToolStripStatusLabel()
        Private ReadOnly UserNameLabel As New ToolStripStatusLabel()
        Private ReadOnly VersionLabel As New ToolStripStatusLabel()

        Public Sub New()
            Me.Items.AddRange(New ToolStripItem() {MessageLabel, FormNameLabel, UserNameLabel, VersionLabel})
        End Sub

        Public Property ProgramMessage As String
            Get
                Return MessageLabel.Text
            End Get
            Set(value As String)
                MessageLabel.Text = value
                Me.Refresh()
            End Set
        End Property

        Public Property FormName As String
            Get
                Return FormNameLabel.Text
            End Get
            Set(value As String)
                FormNameLabel.Text = value
            End Set
        End Property

        Public Property UserName As String
            Get
                Return UserNameLabel.Text
            End Get
            Set(value As String)
                UserNameLabel.Text = value
            End Set
        End Property

        Public Property Version As String
            Get
                Return VersionLabel.Text
            End Get
            Set(value As String)
                VersionLabel.Text = value
            End Set
        End Property

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' The base of the program's ribbon windows: a ribbon at the top, the client panel the window
    ''' fills, and a status line with the program message and the form, user and version items.
    ''' bStart is True until the window's first Load has run; bEnableEvents is the window-wide
    ''' re-entrancy flag its handlers clear while they work and restore afterwards.
    ''' </summary>
    Public Class eBookGeneralRibbonForm
        Inherits DevExpress.XtraBars.Ribbon.RibbonForm

        Public bStart As Boolean = True
        Public bEnableEvents As Boolean = True

        Protected Friend WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
        Protected Friend WithEvents ClientPanel As DevExpress.XtraEditors.PanelControl
        Protected Friend WithEvents GeneralSmallImageCollection As DevExpress.Utils.ImageCollection
        Protected Friend WithEvents RepositoryItemProgressBar1 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
        Protected Friend WithEvents FormNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
        Protected Friend WithEvents UserNameBarStaticItem As DevExpress.XtraBars.BarStaticItem
        Protected Friend WithEvents VersionBarStaticItem As DevExpress.XtraBars.BarStaticItem

        Private ReadOnly StatusLine As New StatusStrip()
        Private ReadOnly ProgramMessageLabel As New ToolStripStatusLabel() With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly FormNameLabel As New ToolStripStatusLabel()
        Private ReadOnly UserNameLabel As New ToolStripStatusLabel()
        Private ReadOnly VersionLabel As New ToolStripStatusLabel()

        ''' <summary>The help page of the window.</summary>
        Public Property UrlDocumentation As String

        ''' <summary>What the window is for, who wrote it and who changed it last, and when.</summary>
        Public Property DescripcionFormulario As String
        Public Property ProgramadorAutor As String
        Public Property ProgramadorUltimaModificación As String
        Public Property FechaCreacionFormulario As Date
        Public Property FechaModificacionFormulario As Date

        ''' <summary>Set by the windows' designers, beside UrlDocumentation.</summary>
        Public Property AllowGenericDocumentation As Boolean

        Public Sub New()
            Me.GeneralSmallImageCollection = New DevExpress.Utils.ImageCollection(New System.ComponentModel.Container())
            Me.RepositoryItemProgressBar1 = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
            Me.FormNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
            Me.UserNameBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
            Me.VersionBarStaticItem = New DevExpress.XtraBars.BarStaticItem()
            Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
            Me.ClientPanel = New DevExpress.XtraEditors.PanelControl()

            Me.SuspendLayout()
            Me.RibbonControl.Dock = DockStyle.Top
            Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.FormNameBarStaticItem, Me.UserNameBarStaticItem, Me.VersionBarStaticItem})
            Me.ClientPanel.Dock = DockStyle.Fill
            Me.StatusLine.Items.AddRange(New ToolStripItem() {Me.ProgramMessageLabel, Me.FormNameLabel, Me.UserNameLabel, Me.VersionLabel})
            Me.Controls.Add(Me.ClientPanel)
            Me.Controls.Add(Me.RibbonControl)
            Me.Controls.Add(Me.StatusLine)
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>Shows the message in the status line at once, with the current status items.</summary>
        Public Sub SetProgramMessage(ByVal Message As String)
            Me.ProgramMessageLabel.Text = Message
            RefreshStatusLine()
            Me.StatusLine.Refresh()
        End Sub

        Private Sub RefreshStatusLine()
            Me.FormNameLabel.Text = Me.FormNameBarStaticItem.Caption
            Me.UserNameLabel.Text = Me.UserNameBarStaticItem.Caption
            Me.VersionLabel.Text = Me.VersionBarStaticItem.Caption
        End Sub

        ''' <summary>Controls a window puts on itself, beside the client panel, stay in front of it.</summary>
        Private Sub eBookGeneralRibbonForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            For Each Child As Control In Me.Controls.Cast(Of Control)().ToList()
                If Child IsNot Me.ClientPanel AndAlso Child IsNot Me.RibbonControl AndAlso Child IsNot Me.StatusLine Then
                    Child.BringToFront()
                End If
            Next
            RefreshStatusLine()
        End Sub

    End Class

End Namespace

' Stand-in for DevExpress (DevExpress.XtraWizard): not served, written from the members the project's files use.
' A header with the page's title and text, the selected page, and Back / Next (Finish) / Cancel buttons.
' Next: PageValidating (Forward) -> if Valid: PageCommit -> SelectedPageChanging -> next page shown -> PageInit.
' Back: PageValidating (Backward) -> if Valid: SelectedPageChanging -> previous page. Finish on the last page:
' PageValidating -> PageCommit -> FinishClick; Cancel: CancelClick. Unless cancelled, both close a modal form.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraWizard

    Public Enum Direction
        Forward
        Backward
    End Enum

    Public Enum WizardStyle
        Wizard97
        WizardAero
    End Enum

    Public Class WizardPageValidatingEventArgs
        Inherits EventArgs
        Public Sub New(direction As Direction)
            Me.Direction = direction
        End Sub
        Public ReadOnly Property Direction As Direction
        Public Property Valid As Boolean = True
        Public Property ErrorText As String = ""
    End Class

    Public Delegate Sub WizardPageValidatingEventHandler(sender As Object, e As WizardPageValidatingEventArgs)

    Public Class WizardPageChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(page As BaseWizardPage)
            Me.Page = page
        End Sub
        Public ReadOnly Property Page As BaseWizardPage
    End Class

    Public Delegate Sub WizardPageChangingEventHandler(sender As Object, e As WizardPageChangingEventArgs)

    Public Class BaseWizardPage
        Inherits Panel
        Private _allowNext As Boolean = True
        Private _allowBack As Boolean = True
        Private _allowCancel As Boolean = True

        Public Event PageValidating As WizardPageValidatingEventHandler
        Public Event PageCommit As EventHandler
        Public Event PageInit As EventHandler

        Public Sub New()
            Dock = DockStyle.Fill
        End Sub

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Changed()
            End Set
        End Property

        Public Property AllowNext As Boolean
            Get
                Return _allowNext
            End Get
            Set(value As Boolean)
                _allowNext = value
                Changed()
            End Set
        End Property

        Public Property AllowBack As Boolean
            Get
                Return _allowBack
            End Get
            Set(value As Boolean)
                _allowBack = value
                Changed()
            End Set
        End Property

        Public Property AllowCancel As Boolean
            Get
                Return _allowCancel
            End Get
            Set(value As Boolean)
                _allowCancel = value
                Changed()
            End Set
        End Property

        ''' <summary>The text shown under the title.</summary>
        Friend Overridable ReadOnly Property HeaderText As String
            Get
                Return ""
            End Get
        End Property

        Protected Sub Changed()
            Dim w = TryCast(Parent, WizardControl)
            If w IsNot Nothing AndAlso w.SelectedPage Is Me Then w.UpdateView()
        End Sub

        Friend Sub RaisePageValidating(e As WizardPageValidatingEventArgs)
            RaiseEvent PageValidating(Me, e)
        End Sub

        Friend Sub RaisePageCommit()
            RaiseEvent PageCommit(Me, EventArgs.Empty)
        End Sub

        Friend Sub RaisePageInit()
            RaiseEvent PageInit(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class WizardPage
        Inherits BaseWizardPage
        Private _descriptionText As String = ""

        Public Property DescriptionText As String
            Get
                Return _descriptionText
            End Get
            Set(value As String)
                _descriptionText = value
                Changed()
            End Set
        End Property

        Friend Overrides ReadOnly Property HeaderText As String
            Get
                Return _descriptionText
            End Get
        End Property
    End Class

    Public Class WelcomeWizardPage
        Inherits BaseWizardPage
        Private _introductionText As String = ""

        Public Property IntroductionText As String
            Get
                Return _introductionText
            End Get
            Set(value As String)
                _introductionText = value
                Changed()
            End Set
        End Property

        Public Property ProceedText As String = ""

        Friend Overrides ReadOnly Property HeaderText As String
            Get
                Return _introductionText & If(ProceedText = "", "", Environment.NewLine & ProceedText)
            End Get
        End Property
    End Class

    Public Class CompletionWizardPage
        Inherits BaseWizardPage
        Private _finishText As String = ""

        Public Property FinishText As String
            Get
                Return _finishText
            End Get
            Set(value As String)
                _finishText = value
                Changed()
            End Set
        End Property

        Public Property ProceedText As String = ""

        Friend Overrides ReadOnly Property HeaderText As String
            Get
                Return _finishText & If(ProceedText = "", "", Environment.NewLine & ProceedText)
            End Get
        End Property
    End Class

    Public Class WizardControl
        Inherits Control
        Implements ISupportInitialize
        Private _selectedPage As BaseWizardPage
        Private _initDone As Boolean
        Private ReadOnly _header As New Panel With {.Dock = DockStyle.Top, .Height = 64}
        Private ReadOnly _title As New Label With {.Location = New Point(12, 8), .AutoSize = True}
        Private ReadOnly _description As New Label With {.Location = New Point(24, 28), .Size = New Size(560, 34)}
        Private ReadOnly _buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        Private ReadOnly _cancelButton As New Button With {.Width = 90}
        Private ReadOnly _nextButton As New Button With {.Width = 90}
        Private ReadOnly _backButton As New Button With {.Width = 90}
        Private _nextText As String = "&Next >"
        Private _previousText As String = "< &Back"
        Private _finishText As String = "&Finish"
        Private _cancelText As String = "Cancel"

        Public Event SelectedPageChanging As WizardPageChangingEventHandler
        Public Event CancelClick As CancelEventHandler
        Public Event FinishClick As CancelEventHandler

        Public Sub New()
            _title.Font = New Font(Font.FontFamily, 11, FontStyle.Bold)
            _header.Controls.AddRange(New Control() {_title, _description})
            _buttons.Controls.AddRange(New Control() {_cancelButton, _nextButton, _backButton})
            Controls.Add(_header)
            Controls.Add(_buttons)
            AddHandler _nextButton.Click, Sub() OnNext()
            AddHandler _backButton.Click, Sub() OnBack()
            AddHandler _cancelButton.Click, Sub() OnCancel()
            AddHandler Pages.Changed, Sub()
                                          If _selectedPage Is Nothing AndAlso Pages.Count > 0 Then Show(Pages(0))
                                          UpdateView()
                                      End Sub
            UpdateView()
        End Sub

        Public ReadOnly Property Pages As New DXCollection(Of BaseWizardPage)
        Public Property HelpText As String = "&Help"
        Public Property Image As Image
        Public Property HeaderImage As Image
        Public Property TitleImage As Image
        Public Property ImageLayout As ImageLayout
        Public Property ImageWidth As Integer
        Public Property ShowHeaderImage As Boolean
        Public Property UseCancelButton As Boolean = True
        Public Property WizardStyle As WizardStyle

        Public Property NextText As String
            Get
                Return _nextText
            End Get
            Set(value As String)
                _nextText = value
                UpdateView()
            End Set
        End Property

        Public Property PreviousText As String
            Get
                Return _previousText
            End Get
            Set(value As String)
                _previousText = value
                UpdateView()
            End Set
        End Property

        Public Property FinishText As String
            Get
                Return _finishText
            End Get
            Set(value As String)
                _finishText = value
                UpdateView()
            End Set
        End Property

        Public Property CancelText As String
            Get
                Return _cancelText
            End Get
            Set(value As String)
                _cancelText = value
                UpdateView()
            End Set
        End Property

        ''' <summary>Setting it moves straight to the page (no validation), raising SelectedPageChanging.</summary>
        Public Property SelectedPage As BaseWizardPage
            Get
                Return _selectedPage
            End Get
            Set(value As BaseWizardPage)
                MoveTo(value)
            End Set
        End Property

        Public Property SelectedPageIndex As Integer
            Get
                Return Pages.IndexOf(_selectedPage)
            End Get
            Set(value As Integer)
                SelectedPage = Pages(value)
            End Set
        End Property

        ''' <summary>Moves to the next page without validating the current one.</summary>
        Public Sub SetNextPage()
            Dim i = SelectedPageIndex
            If i + 1 < Pages.Count Then MoveTo(Pages(i + 1))
        End Sub

        ''' <summary>Clicks Next (Finish on the last page).</summary>
        Friend Sub OnNext()
            Dim page = _selectedPage
            If page Is Nothing OrElse Not page.AllowNext Then Return
            If Not Validated(page, Direction.Forward) Then Return
            page.RaisePageCommit()
            Dim i = Pages.IndexOf(page)
            If i + 1 < Pages.Count Then
                MoveTo(Pages(i + 1))
            Else
                Dim e As New CancelEventArgs
                RaiseEvent FinishClick(Me, e)
                If Not e.Cancel Then CloseModalForm()
            End If
        End Sub

        ''' <summary>Clicks Back.</summary>
        Friend Sub OnBack()
            Dim i = SelectedPageIndex
            If i <= 0 OrElse Not _selectedPage.AllowBack Then Return
            If Validated(_selectedPage, Direction.Backward) Then MoveTo(Pages(i - 1))
        End Sub

        ''' <summary>Clicks Cancel.</summary>
        Friend Sub OnCancel()
            If _selectedPage IsNot Nothing AndAlso Not _selectedPage.AllowCancel Then Return
            Dim e As New CancelEventArgs
            RaiseEvent CancelClick(Me, e)
            If Not e.Cancel Then CloseModalForm()
        End Sub

        Private Function Validated(page As BaseWizardPage, direction As Direction) As Boolean
            Dim e As New WizardPageValidatingEventArgs(direction)
            page.RaisePageValidating(e)
            If Not e.Valid AndAlso Not String.IsNullOrEmpty(e.ErrorText) Then MessageBox.Show(FindForm(), e.ErrorText, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return e.Valid
        End Function

        Private Sub CloseModalForm()
            Dim f = FindForm()
            If f IsNot Nothing AndAlso f.Modal AndAlso f.DialogResult = DialogResult.None Then f.Close()
        End Sub

        Private Sub MoveTo(page As BaseWizardPage)
            If page Is Nothing OrElse page Is _selectedPage Then Return
            Dim e As New WizardPageChangingEventArgs(page)
            RaiseEvent SelectedPageChanging(Me, e)
            If e.Cancel Then Return
            Show(page)
            page.RaisePageInit()
        End Sub

        Private Overloads Sub Show(page As BaseWizardPage)
            _selectedPage = page
            For Each p In Pages
                p.Visible = p Is page
            Next
            UpdateView()
        End Sub

        Friend Sub UpdateView()
            Dim page = _selectedPage
            Dim i = SelectedPageIndex
            _title.Text = If(page Is Nothing, "", page.Text)
            _description.Text = If(page Is Nothing, "", page.HeaderText)
            _backButton.Text = _previousText
            _nextButton.Text = If(page IsNot Nothing AndAlso i = Pages.Count - 1, _finishText, _nextText)
            _cancelButton.Text = _cancelText
            _backButton.Enabled = page IsNot Nothing AndAlso i > 0 AndAlso page.AllowBack
            _nextButton.Enabled = page IsNot Nothing AndAlso page.AllowNext
            _cancelButton.Enabled = page Is Nothing OrElse page.AllowCancel
        End Sub

        ''' <summary>A page put into the control fills the room between the header and the buttons.</summary>
        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is BaseWizardPage Then
                e.Control.BringToFront()
                e.Control.Visible = e.Control Is _selectedPage
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If Not _initDone AndAlso _selectedPage IsNot Nothing Then
                _initDone = True
                _selectedPage.RaisePageInit()
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            UpdateView()
        End Sub
    End Class
End Namespace

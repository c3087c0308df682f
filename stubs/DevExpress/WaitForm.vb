' Stand-in for DevExpress (DevExpress.XtraWaitForm, DevExpress.XtraSplashScreen): not served, written from the members
' the project's files use. The wait form is shown on the caller's thread, on top of its parent.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraWaitForm

    Public Class WaitForm
        Inherits XtraEditors.XtraForm

        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
        End Sub

        Public Overridable Sub SetCaption(caption As String)
        End Sub

        Public Overridable Sub SetDescription(description As String)
        End Sub

        Public Overridable Sub ProcessCommand(cmd As [Enum], arg As Object)
        End Sub
    End Class

    ''' <summary>A caption over a description, with a marquee bar.</summary>
    Public Class ProgressPanel
        Inherits Panel
        Private ReadOnly _caption As New Label With {.Dock = DockStyle.Top, .Height = 18, .Text = "Please Wait"}
        Private ReadOnly _description As New Label With {.Dock = DockStyle.Top, .Height = 16, .Text = "Loading ..."}
        Private ReadOnly _bar As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 8, .Style = ProgressBarStyle.Marquee}

        Public Sub New()
            Controls.AddRange(New Control() {_bar, _description, _caption})
        End Sub

        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceCaption As New AppearanceObject
        Public ReadOnly Property AppearanceDescription As New AppearanceObject
        Public Property ImageHorzOffset As Integer
        Public Property AutoHeight As Boolean

        Public Property Caption As String
            Get
                Return _caption.Text
            End Get
            Set(value As String)
                _caption.Text = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description.Text
            End Get
            Set(value As String)
                _description.Text = value
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraSplashScreen

    Public Class SplashScreenManager
        Inherits Component
        Private ReadOnly _parent As Control
        Private ReadOnly _formType As Type
        Private _form As XtraWaitForm.WaitForm

        Public Sub New(parentControl As Control, splashFormType As Type, useFadeIn As Boolean, useFadeOut As Boolean, parentType As Type)
            _parent = parentControl
            _formType = splashFormType
        End Sub

        Public ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return _form IsNot Nothing AndAlso Not _form.IsDisposed AndAlso _form.Visible
            End Get
        End Property

        Public Sub ShowWaitForm()
            If IsSplashFormVisible Then Return
            OnUiThread(Sub()
                           _form = CType(Activator.CreateInstance(_formType), XtraWaitForm.WaitForm)
                           Dim owner = If(_parent Is Nothing, Nothing, _parent.FindForm())
                           If owner IsNot Nothing AndAlso owner.Visible Then
                               _form.StartPosition = FormStartPosition.Manual
                               _form.Location = New Point(owner.Left + (owner.Width - _form.Width) \ 2, owner.Top + (owner.Height - _form.Height) \ 2)
                               _form.Show(owner)
                           Else
                               _form.StartPosition = FormStartPosition.CenterScreen
                               _form.Show()
                           End If
                           _form.Refresh()
                       End Sub)
        End Sub

        Public Sub CloseWaitForm()
            OnUiThread(Sub()
                           If _form IsNot Nothing Then _form.Close()
                           _form = Nothing
                       End Sub)
        End Sub

        Public Sub SetWaitFormCaption(caption As String)
            OnUiThread(Sub()
                           If _form Is Nothing Then Return
                           _form.SetCaption(caption)
                           _form.Refresh()
                       End Sub)
        End Sub

        Public Sub SetWaitFormDescription(description As String)
            OnUiThread(Sub()
                           If _form Is Nothing Then Return
                           _form.SetDescription(description)
                           _form.Refresh()
                       End Sub)
        End Sub

        ''' <summary>Runs the action on the thread of the wait form (or of the parent before one is shown).</summary>
        Private Sub OnUiThread(action As Action)
            Dim target As Control = If(_form IsNot Nothing AndAlso Not _form.IsDisposed, _form, _parent)
            If target IsNot Nothing AndAlso target.IsHandleCreated AndAlso target.InvokeRequired Then
                target.Invoke(action)
            Else
                action()
            End If
        End Sub
    End Class
End Namespace

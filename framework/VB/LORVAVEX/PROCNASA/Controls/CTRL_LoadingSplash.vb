Namespace LORVAVEX.PROCNASA.Controls

    ''' <summary>
    ''' A small window shown over a form or control while work runs: a caption, a description and a
    ''' bar (moving for the waiting kinds, showing SetProgressValue for Progress). Its methods may be
    ''' called from any thread; they run on the host's thread.
    ''' </summary>
    Public Class CTRL_LoadingSplash

        Public Enum eLoadingType
            Basic
            Normal
            Waiting_Custom
            WaitingProcess
            LargeRounded
            Progress
            NoCallBack
        End Enum

        Private ReadOnly m_Host As Control
        Private ReadOnly m_Type As eLoadingType
        Private ReadOnly m_Form As Form
        Private ReadOnly m_Caption As Label
        Private ReadOnly m_Description As Label
        Private ReadOnly m_Bar As ProgressBar

        Public Sub New(ByVal Host As Control, ByVal LoadingType As eLoadingType, ByVal Alignment As DevExpress.Utils.HorzAlignment)
            m_Host = Host
            m_Type = LoadingType
            Dim oAlign As ContentAlignment = If(Alignment = DevExpress.Utils.HorzAlignment.Center, ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft)
            m_Caption = New Label With {.Dock = DockStyle.Top, .Height = 24, .TextAlign = oAlign, .Font = New Font(Control.DefaultFont, FontStyle.Bold), .Text = "Cargando..."}
            m_Description = New Label With {.Dock = DockStyle.Top, .Height = 36, .TextAlign = oAlign, .Text = "Espere por favor"}
            m_Bar = New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 16, .Minimum = 0, .Maximum = 100,
                                          .Style = If(LoadingType = eLoadingType.Progress, ProgressBarStyle.Continuous, ProgressBarStyle.Marquee)}
            m_Form = New Form With {.FormBorderStyle = FormBorderStyle.FixedSingle, .ControlBox = False, .ShowInTaskbar = False,
                                    .StartPosition = FormStartPosition.Manual, .Padding = New Padding(8), .Text = String.Empty,
                                    .Size = If(LoadingType = eLoadingType.LargeRounded, New Size(420, 130), New Size(320, 110))}
            m_Form.Controls.Add(m_Description)
            m_Form.Controls.Add(m_Caption)
            m_Form.Controls.Add(m_Bar)
        End Sub

        ''' <summary>Runs the action on the host's thread.</summary>
        Private Sub OnHost(ByVal Action As Action)
            If m_Host IsNot Nothing AndAlso m_Host.IsHandleCreated AndAlso m_Host.InvokeRequired Then
                m_Host.Invoke(Action)
            Else
                Action()
            End If
        End Sub

        Public Sub Show()
            OnHost(Sub()
                       Dim oOwner As Form = If(m_Host Is Nothing, Nothing, m_Host.FindForm())
                       If oOwner IsNot Nothing Then
                           Dim oArea As Rectangle = m_Host.RectangleToScreen(m_Host.ClientRectangle)
                           m_Form.Location = New Point(oArea.Left + (oArea.Width - m_Form.Width) \ 2, oArea.Top + (oArea.Height - m_Form.Height) \ 2)
                           If m_Form.Owner Is Nothing AndAlso Not ReferenceEquals(oOwner, m_Form) Then m_Form.Owner = oOwner
                       End If
                       If Not m_Form.Visible Then m_Form.Show()
                       m_Form.BringToFront()
                       m_Form.Refresh()
                   End Sub)
        End Sub

        Public Sub Show(ByVal Caption As String, ByVal Description As String)
            SetCaption(Caption)
            SetDescription(Description)
            Show()
        End Sub

        Public Sub Hide()
            OnHost(Sub() m_Form.Hide())
        End Sub

        Public Sub SetCaption(ByVal Caption As String)
            OnHost(Sub()
                       m_Caption.Text = Caption
                       m_Caption.Refresh()
                   End Sub)
        End Sub

        Public Sub SetDescription(ByVal Description As String)
            OnHost(Sub()
                       m_Description.Text = Description
                       m_Description.Refresh()
                   End Sub)
        End Sub

        ''' <summary>Shows a percentage (0 to 100) on the bar.</summary>
        Public Sub SetProgressValue(ByVal Value As Integer)
            OnHost(Sub()
                       m_Bar.Style = ProgressBarStyle.Continuous
                       m_Bar.Value = Math.Max(m_Bar.Minimum, Math.Min(m_Bar.Maximum, Value))
                   End Sub)
        End Sub

    End Class

End Namespace

' Collects and registers a satellite serial key through an embedded validation user control. Most
' properties pass their values straight to that control, so the host sets them on the form and the
' control uses them when registering. ProjectId is the only value the form keeps itself, and the
' register button passes it to the control. A successful registration closes the dialog with OK.
Namespace Forms
Public Class xCNC240010

#Region " Public Properties "

    Public Property ProgramCode() As String
        Get
            ' The label text is the stored value. The setter also copies it to the control so both
            ' stay the same.
            Return lblProgramCode.Text
        End Get
        Set(ByVal value As String)
            lblProgramCode.Text = value
            ValidateSatelliteSerialKeyXtraUserControl.ProgramCode = value
        End Set
    End Property

    Public Property LicenseServiceProxy() As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl.LicenseServiceProxy
        End Get
        Set(ByVal value As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy)
            ValidateSatelliteSerialKeyXtraUserControl.LicenseServiceProxy() = value
        End Set
    End Property

    Public Property IsValid() As Boolean
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl.IsValid
        End Get
        Set(ByVal value As Boolean)
            ValidateSatelliteSerialKeyXtraUserControl.IsValid() = value
        End Set
    End Property

    ''' <summary>
    ''' Stays 0 unless the host sets it. It is sent to RegisterSerialKey when the user clicks
    ''' register.
    ''' </summary>
    Private _ProjectId As Integer
    Public Property ProjectId() As Integer
        Get
            Return _ProjectId
        End Get
        Set(ByVal value As Integer)
            _ProjectId = value
        End Set
    End Property

    Public Property ProductUrl() As String
        Get
            Return ValidateSatelliteSerialKeyXtraUserControl.ProductUrl
        End Get
        Set(ByVal value As String)
            ValidateSatelliteSerialKeyXtraUserControl.ProductUrl = value
        End Set
    End Property
#End Region

#Region " Form Events "

    Private Sub xCNC240010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub


  Private Sub btnRegisterKey_Click(sender As Object, e As EventArgs) Handles btnRegisterKey.Click
    ' The form closes with OK only when RegisterSerialKey returns True. Otherwise it stays open
    ' and DialogResult does not change.
    If ValidateSatelliteSerialKeyXtraUserControl.RegisterSerialKey(Me.ProjectId) = True Then
      Me.DialogResult = Windows.Forms.DialogResult.OK
      Me.Close()
    End If

  End Sub

#End Region

#Region "Technical Events"
    Private Sub ShowMessage(ByVal msg As String)
        Dim HabFrm As eBookGeneralRibbonForm
        ' The message is shown only when FindForm returns an eBookGeneralRibbonForm. For any other
        ' result it is dropped without an error.
        HabFrm = TryCast(Me.FindForm, eBookGeneralRibbonForm)

        If HabFrm IsNot Nothing Then
            HabFrm.SetProgramMessage(msg)
        End If
    End Sub
#End Region

End Class
End Namespace

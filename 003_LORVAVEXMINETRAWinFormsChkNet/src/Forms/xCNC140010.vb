' Shows a license-activation dialog that hands all validation to an embedded validation control
' and, on success, returns the validated license to the caller with DialogResult OK. The form
' stores only LicenseInfo itself; UserLogin and LicenseServiceProxy pass straight through to child
' controls. Every handler checks the bEnableEvents busy flag, clears it while working and restores
' it in Finally, so clicks during work are ignored and the flag comes back even after an
' exception. The proxy button builds a WebProxy with credentials from a configuration dialog and
' then reloads the validation control.
Imports DevExpress.Utils
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Common.Forms

Namespace Forms
''' <summary>
''' Forma para la activación de la licencia otorgada al equipo
''' </summary>
''' <remarks></remarks>
Public Class xCNC140010
    Inherits eBookGeneralRibbonForm

#Region "Declaraciones"
#Region "Propiedades públicas"
    ''' <summary>
    ''' Obtiene o establece la información de la licencia validada
    ''' </summary>
    Public Property LicenseInfo As CLS_LicenseInfo
    ''' <summary>
    ''' Obtiene o establece el nombre de usuario de la licencia
    ''' </summary>
    Public Property UserLogin As String
        Get
            ' The login has no field of its own; it lives in the text of cmdContact, so reading it
            ' returns whatever that control currently shows.
            Return cmdContact.Text
        End Get
        Set(value As String)
            cmdContact.Text = value
        End Set
    End Property

    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            ' Both accessors forward to the validation control, which is the object that uses the
            ' service proxy when it validates.
            Return ValidateLicenseXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CLS_LicenseServiceProxy)
            ValidateLicenseXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property


#End Region
#End Region

#Region "Constructores"


#End Region

#Region "Eventos"
    ''' <summary>
    '''Evento de carga de formulario
    '''</summary>
    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        ' bStart makes this setup run only on the first Load; it is cleared before anything else
        ' runs.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                ' The wait cursor and the cleared flag are undone in the Finally block below,
                ' whatever happens inside Try.
                Me.Cursor = Cursors.WaitCursor
                FormNameBarStaticItem.Caption = Me.Name
                UserNameBarStaticItem.Caption = String.Empty
                Me.Show()
                Try
                Finally
                    SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub


    Private Sub btnAceptar_Click(sender As Object, e As EventArgs) Handles btnAceptar.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' On success the control's license is copied into this form's property so the
                ' caller can read it after ShowDialog returns OK; on failure the form stays open
                ' and shows the control's ErrorMessage.
                If ValidateLicenseXtraUserControl1.IsValid Then
                    Me.LicenseInfo = ValidateLicenseXtraUserControl1.LicenseInfo
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    MessageBox.Show(String.Format("No pudo realizarse la activación de funcionalidades porque existen las siguientes inconsistencias: {0}", ValidateLicenseXtraUserControl1.ErrorMessage), "Licenciamiento", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch Ex As Exception
                ' An exception during validation is only reported, so the dialog stays open and
                ' DialogResult is not set to OK.
                MessageBox.Show(String.Format("No pudo realizarse la validación del código aportado por el usuario. Error: {0}", Ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ProxyLinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ProxyLinkLabel.LinkClicked
        Process.Start("http://licencias.example/Licencias.htm")
    End Sub

#End Region

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                SetProgramMessage("Por favor, espere unos segundos.")
                ' A null or empty UrlDocumentation does nothing, so the button is then a no-op
                ' apart from the status message.
                If Not String.IsNullOrEmpty(UrlDocumentation) Then
                    Process.Start(UrlDocumentation)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        If bEnableEvents Then
            bEnableEvents = False

            Try
                SetProgramMessage("Este equipo está configurado para conectarse a Internet a través de un proxy, por favor, configúrenlo...")
                Dim ProxyConfigForm As New xProxyConfig
                Dim Credential As System.Net.NetworkCredential

                ' The proxy is replaced only when the configuration dialog is confirmed; if it is
                ' cancelled, the control keeps whatever Proxy it already had.
                If ProxyConfigForm.ShowDialog = DialogResult.OK Then
                    ' The credential takes the user name, password and domain in that order from
                    ' the configuration control.
                    Credential = New System.Net.NetworkCredential(ProxyConfigForm.ProxyConfigurationXtraUserControl1.ProxyUserName,
                                                                      ProxyConfigForm.ProxyConfigurationXtraUserControl1.ProxyPass,
                                                                      ProxyConfigForm.ProxyConfigurationXtraUserControl1.ProxyDomain)

                    ValidateLicenseXtraUserControl1.Proxy = New System.Net.WebProxy(ProxyConfigForm.ProxyConfigurationXtraUserControl1.ProxyServer,
                                                                                         ProxyConfigForm.ProxyConfigurationXtraUserControl1.ProxyPort)
                    ' Credentials are attached after the WebProxy is created, so the proxy the
                    ' control holds carries them on later requests.
                    ValidateLicenseXtraUserControl1.Proxy.Credentials = Credential

                End If
                ' LoadControl runs whether or not the dialog was confirmed, so the control reloads
                ' with the proxy it currently holds.
                ValidateLicenseXtraUserControl1.LoadControl()
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub
End Class
End Namespace

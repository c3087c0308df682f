' Lets a user enter a license key and checks it against an online license service through a
' service proxy. On load, LoadControl prepares the proxy and shows whether the server answers.
' Each text change re-runs the check once the key is 19 characters long. A passing check sets
' IsValid, shows the confirmation picture and raises LicenseValidated, while SetError clears all
' three results.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace Controls
Public Class ValidateLicenseXtraUserControl

   Private _License As CLS_License
   Public Event LicenseValidated(ByVal Sender As Object, ByVal e As System.EventArgs)
   ''' <summary>
   ''' Filled by GetLicense on each 19-character entry; stays Nothing when the key is not found.
   ''' </summary>
   Public Property LicenseInfo As CLS_LicenseInfo
   Public Property IsValid As Boolean
   Public Property ErrorMessage As String = ""
   ''' <summary>
   ''' A host can assign this before the control loads; otherwise LoadControl creates a default
   ''' instance.
   ''' </summary>
   Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
   ''' <summary>
   ''' Only copied into the service proxy by LoadControl, so it must be set before the control
   ''' loads.
   ''' </summary>
   Public Property Proxy As Net.WebProxy

   Private Sub ValidateLicenseXtraUserControl_Load(sender As Object, e As EventArgs) Handles Me.Load
      Try
         FindForm().Cursor = Cursors.WaitCursor
         Me.LoadControl()
      Catch ex As Exception
         MessageBox.Show(String.Format("Error al cargar el control de validación de la licencia: ""{0}""", ex.Message))
      Finally
         SetStatus(String.Empty)
         FindForm().Cursor = Cursors.Default
      End Try
   End Sub

   Private Sub txtLicenceNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextEdit1.TextChanged
      Try
         ' The length check counts the untrimmed text, so spaces around the key count toward the
         ' 19, but the lookup receives the trimmed key.
         If TextEdit1.Text.Length = 19 Then
            FindForm().Cursor = Cursors.WaitCursor
            SetStatus("Validando Licencia...")
            'Call web service to validate license
            LicenseInfo = LicenseServiceProxy.GetLicense(TextEdit1.Text.Trim)
            If LicenseInfo IsNot Nothing Then
               Try
                  If LicenseServiceProxy.ValidateLicense(LicenseInfo) Then
                     IsValid = True
                     SetStatus("Licencia Válida.")
                     PictureEdit1.Visible = True
                     RaiseEvent LicenseValidated(Me, New EventArgs)
                  End If

               Catch ex As Exception
                  SetError(ex.Message)
               End Try

            Else
               SetError("Clave de la licencia inválida.")
            End If
         Else
            SetError("Introduzca un clave de licencia válido.")
            ' SetError just wrote the prompt to the label; clearing it leaves the prompt only in
            ' ErrorMessage.
            lblLicenceStatus.Text = String.Empty
            IsValid = False
         End If
      Catch ex As Exception
         MessageBox.Show(ex.Message)
      Finally
         Me.FindForm().Cursor = Cursors.Default
      End Try
   End Sub

   Public Function LoadControl() As Boolean

      If LicenseServiceProxy Is Nothing Then
         LicenseServiceProxy = New CLS_LicenseServiceProxy
      End If

      If Proxy IsNot Nothing Then
         LicenseServiceProxy.Proxy = Proxy
      End If
      SetStatus("Estableciendo conexión con el servicio de validación...")

      ' Any exception from the status call is shown as Offline with a warning; the Finally then
      ' clears the connecting message.
      Try
         lblConnectionStatusInfo.Text = String.Format("Estado del Servidor: {0}", LicenseServiceProxy.LicenseServiceActive().ToString())
      Catch
         lblConnectionStatusInfo.Text = "Estado del Servidor: Offline"
         MessageBox.Show("El servicio de validación en línea no está operativo, verifique la conexión al internet para que pueda realizar la validación de su licencia.", "Atención", MessageBoxButtons.OK, MessageBoxIcon.Warning)
      Finally
         SetStatus(String.Empty)
      End Try
      ' Returns True whether or not the service responded.
      Return True
   End Function

   Private Sub SetStatus(ByVal _Status As String)
      lblLicenceStatus.ForeColor = Color.Black
      lblLicenceStatus.Text = _Status
   End Sub

   ''' <summary>
   ''' Any error also undoes an earlier success: IsValid becomes False and the confirmation picture
   ''' is hidden.
   ''' </summary>
   Private Sub SetError(ByVal _Status As String)
      lblLicenceStatus.ForeColor = Color.Red
      ErrorMessage = _Status
      lblLicenceStatus.Text = _Status
      IsValid = False
      PictureEdit1.Visible = False
   End Sub

End Class
End Namespace

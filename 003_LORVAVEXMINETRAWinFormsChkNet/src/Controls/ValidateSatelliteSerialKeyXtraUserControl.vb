' Lets the user type a satellite serial key, checks it with the license service once it reaches 19
' characters, and later registers it for a project. The text-change handler sets IsValid and
' raises SerialKeyValidated, and RegisterSerialKey depends on that flag, so validation must come
' before registration. A proxy is created on Load unless the host assigned one first. Status
' messages reach the host only when it is an eBookGeneralRibbonForm.
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Controls

    Public Class ValidateSatelliteSerialKeyXtraUserControl

        Public Event SerialKeyValidated(ByVal sender As Object, ByVal e As EventArgs)

        Public Property ProgramCode As String
        Public Property IsValid As Boolean
        Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Public Property ProductUrl As String
        ''' <summary>
        ''' The setter skips the assignment while the text box does not exist yet. The getter has no
        ''' such guard.
        ''' </summary>
        Public Property SerialKey As String
            Get
                Return txtSerialKey.Text
            End Get
            Set(value As String)
                If txtSerialKey IsNot Nothing Then
                    txtSerialKey.Text = value
                End If
            End Set
        End Property
        Public Property ExpirationDate As Date

        Private Sub ValidateSatelliteSerialKeyXtraUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            If String.IsNullOrEmpty(ProductUrl) Then
                LinkLabel1.Visible = False
            End If

            ' A host may assign a shared proxy before Load. Only when none was given is one
            ' created here and LicenseServiceActive called on it.
            If LicenseServiceProxy Is Nothing Then
                LicenseServiceProxy = New CLS_LicenseServiceProxy
                LicenseServiceProxy.LicenseServiceActive()
            End If
        End Sub

        Private Sub txtSerialKey_TextChanged(sender As Object, e As EventArgs) Handles txtSerialKey.TextChanged
            Try
                ' The service is called only at exactly 19 characters. Any other length clears the
                ' error, resets IsValid and hides the check image.
                If txtSerialKey.Text.Length = 19 Then
                    MyBase.FindForm.Cursor = Cursors.WaitCursor
                    ReportForm("Validando número de serie satelital...")
                    Dim msg As String = LicenseServiceProxy.SatelliteSerialIsValidForRegister(ProgramCode, txtSerialKey.Text.Trim())
                    ' An empty message from the service means the key is accepted. Any other text
                    ' is shown as the error on the text box.
                    If String.IsNullOrEmpty(msg) Then
                        IsValid = True
                        PictureEdit1.Visible = True
                        RaiseEvent SerialKeyValidated(Me, New EventArgs)
                    Else
                        ShowError(msg)
                    End If
                Else
                    ShowError(String.Empty)
                    IsValid = False
                    PictureEdit1.Visible = False
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ' The owner form is fetched again and checked for Nothing, so the cursor reset
                ' also runs when the control sits on no form.
                Dim ownerForm As Form = MyBase.FindForm
                If ownerForm IsNot Nothing Then
                    ownerForm.Cursor = Cursors.Default
                End If
                ReportForm(String.Empty)
                Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub LinkLabel1_Click(sender As Object, e As EventArgs) Handles LinkLabel1.Click
            Try
                Cursor = Cursors.WaitCursor
                ReportForm("Abriendo página de internet...")
                System.Diagnostics.Process.Start(ProductUrl)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ReportForm(String.Empty)
                Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' When the host is not an eBookGeneralRibbonForm, the message is ignored.
        ''' </summary>
        Private Sub ReportForm(ByVal msg As String)
            Dim frm = TryCast(MyBase.FindForm, eBookGeneralRibbonForm)
            If frm IsNot Nothing Then
                frm.SetProgramMessage(msg)
            End If
        End Sub

        ''' <summary>
        ''' An empty message clears the error indicator, which is how stale errors are removed on
        ''' other lengths.
        ''' </summary>
        Private Sub ShowError(ByVal msg As String)
            DxErrorProvider1.SetError(txtSerialKey, msg)
        End Sub

        ''' <summary>
        ''' Returns True only when the key was validated, ProjectId is positive and the service
        ''' registration succeeded. The local CLS_SatelliteBAL record is written only after that
        ''' success.
        ''' </summary>
        Public Function RegisterSerialKey(ByVal ProjectId As Integer) As Boolean
            Try
                If Me.IsValid Then
                    If ProjectId <= 0 Then
                        Throw New Exception("El proyecto al que se desea registrar el número de serie, no existe esta dado de alta.")
                    End If

                    ReportForm("Guardando número de serie satelital...")
                    Dim bSuccess As Boolean = LicenseServiceProxy.RegisterSatelliteSerialKey(ProjectId, ProgramCode, txtSerialKey.Text)
                    If bSuccess Then
                        Dim satelliteBAL As New CLS_SatelliteBAL()
                        satelliteBAL.RegisterSatelliteSerialKey(ProgramCode, txtSerialKey.Text.Trim())
                        Return True
                    End If
                Else
                    MessageBox.Show("Número de serie no es válido, verifique que sea correcto.")
                    txtSerialKey.Focus()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ReportForm(String.Empty)
                Cursor = Cursors.Default
            End Try

            ' Reached for an invalid key, a failed service registration or a caught exception.
            Return False

        End Function

    End Class

End Namespace

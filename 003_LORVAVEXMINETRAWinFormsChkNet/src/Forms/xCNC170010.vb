' Shows a license's ID in the security-code box and, when the send button is clicked, asks the
' license service proxy to recover the security code for that ID, reports the email it went to and
' closes with OK. Both handlers clear bEnableEvents while working and restore it in Finally, so
' events raised meanwhile are ignored. LicenseInfo and LicenseServiceProxy are only read here, so
' the caller sets them before showing the form.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Forms
Public Class xCNC170010
#Region "Atributos"

    Public Property LicenseInfo As CLS_LicenseInfo
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
#End Region
#Region "Eventos"
    Private Sub Form_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' bStart is cleared first, so this setup runs only on the first Load.
        If bStart Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Me.FormNameBarStaticItem.Caption = Me.Name
                Try
                    ' A binding failure is caught and shown, and the form stays open.
                    Me.TBX_CODIGOSEGURIDAD.DataBindings.Add("EditValue", Me.LicenseInfo, "ID")
                Catch ex As Exception
                    MessageBox.Show(String.Format("Problema al iniciar el formulario : {0}", ex.Message))
                Finally
                    Me.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If

        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles txEnviarClave.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim oLicense = New CLS_License
                ' If this throws, the Catch shows the error and the form stays open without an OK
                ' DialogResult.
                LicenseServiceProxy.RecoverSecurityCode(Me.LicenseInfo.ID)
                MessageBox.Show(String.Format("Se han enviado los datos de acceso a su email {0}", Me.LicenseInfo.Email), _
                                "Correo Electrónico Enviado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Catch ex As Exception
                MessageBox.Show(String.Format("Problema al recuperar los códigos de seguridad : {0}", ex.Message))
            Finally
                Me.SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#End Region
End Class
End Namespace

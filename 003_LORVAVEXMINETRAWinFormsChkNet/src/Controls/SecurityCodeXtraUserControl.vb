' Binds a license record's security code and email to two text boxes, validates what the user
' typed and submits it through a license service proxy. Callers must set LicenseInfo and
' LicenseServiceProxy before the control loads, because binding happens only in Load.
' SaveSecurityInfo commits pending edits, validates them and then submits.
Namespace Controls
Public Class SecurityCodeXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    Public Property LicenseInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo
    Public Property LicenseServiceProxy As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

    Private Sub SecurityCodeXtraUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            If LicenseInfo IsNot Nothing Then
                txtCodigo.DataBindings.Add("text", LicenseInfo, "SecurityCode")
                txtEmail.DataBindings.Add("text", LicenseInfo, "Email")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Function EndCurrentEdit() As Boolean
        Dim result As Boolean
        Try
            ' Committing pushes typed text back into LicenseInfo, which SaveSecurityInfo reads; if
            ' any commit throws, the message is shown and the result stays False.
            txtCodigo.DataBindings.Item("text").BindingManagerBase.EndCurrentEdit()
            txtEmail.DataBindings.Item("text").BindingManagerBase.EndCurrentEdit()
            result = True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return result
    End Function

    Public Function DataIsValid() As Boolean
        'security code:cannot be null
        If String.IsNullOrEmpty(txtCodigo.Text.Trim) Then
            MessageBox.Show("Password cannot be empty!")
            txtCodigo.Focus()
            Return False
            'security code: must be equal to the connfirm
        ElseIf String.Compare(txtCodigo.Text.Trim, txtroña2.Text.Trim, False) <> 0 Then
            MessageBox.Show("Password must match the confirm password.")
            txtroña2.Focus()
            Return False
            'email: cannot be  null
        ElseIf String.IsNullOrEmpty(txtEmail.Text.Trim) Then
            MessageBox.Show("Email cannot be empty!")
            txtEmail.Focus()
            Return False
        ElseIf Not LORVAVEX.PROCNASA.BusinessLayer.CLS_Email.IsValidEmailAddress(txtEmail.Text) Then
            MessageBox.Show("Email format is invalid!")
            txtEmail.Focus()
            Return False
        End If
        Return True
    End Function

    Public Function SaveSecurityInfo() As Boolean
        Try
            'ensure all active edits have been committed first
            Me.EndCurrentEdit()
            'only attempt submit of data if all data is vaid
            If DataIsValid() Then
                ' Values come from LicenseInfo rather than the text boxes, so the earlier commit
                ' is what carries the user's edits.
                LicenseServiceProxy.SaveSecurityInfo(LicenseInfo.Id, LicenseInfo.SecurityCode, LicenseInfo.Email, String.Empty, String.Empty)
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Reached when validation fails or any step throws.
        Return False
    End Function

End Class
End Namespace

Namespace LORVAVEX.MINETRA.WinForms.Common.Forms

    ''' <summary>Asks for the network proxy; OK when the user accepts it with a server typed.</summary>
    Public Class xProxyConfig
        Inherits DevExpress.XtraEditors.XtraForm

        Public ReadOnly ProxyConfigurationXtraUserControl1 As New Controls.ProxyConfigurationXtraUserControl()
        Private WithEvents AcceptSimpleButton As New DevExpress.XtraEditors.SimpleButton() With {.Text = "Aceptar"}
        Private ReadOnly CancelSimpleButton As New DevExpress.XtraEditors.SimpleButton() With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Me.ProxyConfigurationXtraUserControl1.Location = New Point(4, 4)
            Dim Top As Integer = Me.ProxyConfigurationXtraUserControl1.Bottom + 8
            Me.AcceptSimpleButton.Location = New Point(150, Top)
            Me.AcceptSimpleButton.Size = New Size(85, 24)
            Me.CancelSimpleButton.Location = New Point(241, Top)
            Me.CancelSimpleButton.Size = New Size(85, 24)
            Me.Controls.AddRange(New Control() {Me.ProxyConfigurationXtraUserControl1, Me.AcceptSimpleButton, Me.CancelSimpleButton})
            Me.ClientSize = New Size(340, Top + 34)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.CancelButton = Me.CancelSimpleButton
            Me.Text = "Configuración del proxy"
        End Sub

        Private Sub AcceptSimpleButton_Click(sender As Object, e As EventArgs) Handles AcceptSimpleButton.Click
            If String.IsNullOrEmpty(Me.ProxyConfigurationXtraUserControl1.ProxyServer) Then
                MessageBox.Show("Indique el servidor del proxy.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Me.DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace

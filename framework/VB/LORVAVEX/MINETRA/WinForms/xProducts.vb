Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' The products (satellites) installed in the project in use, with their version and serial
    ''' key. EstuderMainForm is the window that opened it, which refreshes itself afterwards.
    ''' </summary>
    Public Class xProducts
        Inherits DevExpress.XtraEditors.XtraForm

        Public Property EstuderMainForm As Form

        Private ReadOnly ProductsGrid As New DataGridView() With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                                                    .AllowUserToDeleteRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
        Private WithEvents CloseButton As New DevExpress.XtraEditors.SimpleButton() With {.Text = "Cerrar", .DialogResult = DialogResult.OK}

        Public Sub New()
            Dim ButtonPanel As New Panel() With {.Dock = DockStyle.Bottom, .Height = 40}
            Me.CloseButton.Location = New Point(8, 8)
            Me.CloseButton.Size = New Size(90, 24)
            ButtonPanel.Controls.Add(Me.CloseButton)
            Me.Controls.Add(Me.ProductsGrid)
            Me.Controls.Add(ButtonPanel)
            Me.ClientSize = New Size(560, 320)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "Gestión de productos"
            Me.AcceptButton = Me.CloseButton
        End Sub

        Private Sub xProducts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Try
                Me.ProductsGrid.DataSource = New CLS_SatelliteBAL().GetSatellites()
            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudieron leer los productos del proyecto: {0}", ex.Message), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

    End Class

End Namespace

Imports LORVAVEX.PROCNASA.Data.GeneralTables

Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' Shows the progress of a long job: the bar follows the Value of the progress table's row and
    ''' the label its Message, each time the job changes them (the job lets the window repaint).
    ''' </summary>
    Public Class xFrmProgress
        Inherits DevExpress.XtraEditors.XtraForm

        Public WithEvents ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
        Private ReadOnly MessageLabel As DevExpress.XtraEditors.LabelControl
        Private WithEvents ProgressTable As ProgressTableDataTable

        Public Sub New(ByVal ProgressTable As ProgressTableDataTable)
            Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl()
            Me.MessageLabel = New DevExpress.XtraEditors.LabelControl()
            Me.SuspendLayout()
            Me.MessageLabel.Location = New Point(12, 12)
            Me.MessageLabel.Size = New Size(420, 20)
            Me.ProgressBarControl1.Location = New Point(12, 40)
            Me.ProgressBarControl1.Size = New Size(420, 22)
            Me.ClientSize = New Size(444, 76)
            Me.Controls.Add(Me.MessageLabel)
            Me.Controls.Add(Me.ProgressBarControl1)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.ControlBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "Progreso"
            Me.ResumeLayout(False)
            Me.ProgressTable = ProgressTable
            ShowProgress()
        End Sub

        Private Sub ProgressTable_ColumnChanged(sender As Object, e As DataColumnChangeEventArgs) Handles ProgressTable.ColumnChanged
            ShowProgress()
        End Sub

        Private Sub ShowProgress()
            If ProgressTable Is Nothing OrElse ProgressTable.Rows.Count = 0 Then Return
            Dim Row As ProgressTableRow = CType(ProgressTable.Rows(0), ProgressTableRow)
            Dim Maximum As Integer = Me.ProgressBarControl1.Properties.Maximum
            Me.ProgressBarControl1.Position = Math.Max(0, Math.Min(Row.Value, Maximum))
            Me.MessageLabel.Text = Row.Message
        End Sub

    End Class

End Namespace

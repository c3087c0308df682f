Imports LORVAVEX.PROCNASA.Data.GeneralTables

Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' Shows the progress of a long job: the bar follows the Value of the progress table's row and
    ''' the label its Message, each time the job changes them (the job lets the window repaint).
    ''' </summary>
    Public Class xFrmProgress
        Inherits DevExpress.XtraEditors.XtraForm

        Public ReadOnly ProgressBarControl1 As ProgressBarControl
        Private ReadOnly MessageLabel As DevExpress.XtraEditors.LabelControl
        Private WithEvents ProgressTable As ProgressTableDataTable

        Public Sub New(ByVal ProgressTable As ProgressTableDataTable)
            Me.ProgressBarControl1 = New ProgressBarControl()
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
            Me.ProgressBarControl1.Value = Math.Max(0, Math.Min(Row.Value, Me.ProgressBarControl1.Maximum))
            Me.MessageLabel.Text = Row.Message
        End Sub

        ''' <summary>The bar; its scale is set through Properties, as the windows that open this one do.</summary>
        Public Class ProgressBarControl
            Inherits ProgressBar

            Public ReadOnly Property Properties As ProgressBar
                Get
                    Return Me
                End Get
            End Property
        End Class

    End Class

End Namespace

' Stand-in for DevExpress (DevExpress.XtraVerticalGrid): not served, written from the members the project's files use.
' Rows show as caption / value lines of a DataGridView; a category row is a bold caption line before its child rows.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraVerticalGrid.Rows

Namespace DevExpress.XtraVerticalGrid.Rows

    Public Class RowProperties
        Public Property Caption As String = ""
        Public Property Value As Object
        Public Property AllowEdit As Boolean = True
        Public Property RowEdit As RepositoryItem
    End Class

    Public Class BaseRow
        Public ReadOnly Property Properties As New RowProperties
        Public ReadOnly Property ChildRows As New DXCollection(Of BaseRow)
    End Class

    Public Class CategoryRow
        Inherits BaseRow
        Public Sub New(caption As String)
            Properties.Caption = caption
        End Sub
    End Class

    Public Class EditorRow
        Inherits BaseRow
    End Class
End Namespace

Namespace DevExpress.XtraVerticalGrid

    Public Class VGridControl
        Inherits DataGridView
        Implements ISupportInitialize
        Private ReadOnly _lines As New List(Of BaseRow)

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersVisible = False
            ColumnHeadersVisible = False
            BackgroundColor = SystemColors.Window
            Columns.Add(New DataGridViewTextBoxColumn With {.ReadOnly = True, .Width = 150})
            Columns.Add(New DataGridViewTextBoxColumn With {.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            AddHandler Me.Rows.Changed, Sub() ShowRows()
        End Sub

        Public Shadows ReadOnly Property Rows As New DXCollection(Of BaseRow)
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection

        Public Property RecordWidth As Integer
            Get
                Return Columns(1).Width
            End Get
            Set(value As Integer)
                Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                Columns(1).Width = value
            End Set
        End Property

        Public Sub BestFit()
            AutoResizeColumn(0, DataGridViewAutoSizeColumnMode.AllCells)
            AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
        End Sub

        Private Sub ShowRows()
            MyBase.Rows.Clear()
            _lines.Clear()
            For Each r In Rows
                AddLine(r)
            Next
        End Sub

        Private Sub AddLine(row As BaseRow)
            Dim i = MyBase.Rows.Add()
            Dim line = MyBase.Rows(i)
            _lines.Add(row)
            line.Cells(0).Value = row.Properties.Caption
            If TypeOf row Is CategoryRow Then
                line.DefaultCellStyle.Font = New Font(Font, FontStyle.Bold)
                line.DefaultCellStyle.BackColor = SystemColors.Control
            ElseIf TypeOf row.Properties.RowEdit Is RepositoryItemHyperLinkEdit Then
                line.Cells(1) = New DataGridViewLinkCell With {.Value = row.Properties.Value}
            Else
                line.Cells(1).Value = row.Properties.Value
                If TypeOf row.Properties.RowEdit Is RepositoryItemMemoEdit Then line.Cells(1).Style.WrapMode = DataGridViewTriState.True
            End If
            line.Cells(1).ReadOnly = Not row.Properties.AllowEdit OrElse (row.Properties.RowEdit IsNot Nothing AndAlso row.Properties.RowEdit.ReadOnly)
            For Each child In row.ChildRows
                AddLine(child)
            Next
        End Sub

        ''' <summary>A click on a link value opens the link.</summary>
        Protected Overrides Sub OnCellContentClick(e As DataGridViewCellEventArgs)
            MyBase.OnCellContentClick(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex <> 1 Then Return
            Dim row = _lines(e.RowIndex)
            If TypeOf row.Properties.RowEdit Is RepositoryItemHyperLinkEdit AndAlso row.Properties.Value IsNot Nothing Then
                Try
                    Process.Start(row.Properties.Value.ToString())
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

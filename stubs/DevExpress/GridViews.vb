' Stand-in for DevExpress (DevExpress.XtraGrid.Views.Grid, DevExpress.XtraGrid.Views.Layout): not served, written from
' the members the project's files use. GridView: a DataGridView in virtual mode over the view's rows. LayoutView: one
' card per row, each field where the template card puts it.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GridMultiSelectMode
        RowSelect
        CellSelect
        CheckBoxRowSelect
    End Enum

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property AllowAddRows As DefaultBoolean
        Public Property AllowDeleteRows As DefaultBoolean
        Public Property AutoExpandAllGroups As Boolean
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property MultiSelect As Boolean
        Public Property MultiSelectMode As GridMultiSelectMode
        Public Property CheckBoxSelectorField As String = ""
        Public Property ShowCheckBoxSelectorInColumnHeader As DefaultBoolean
    End Class

    Public Class GridOptionsView
        Public Property ShowFooter As Boolean
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowIndicator As Boolean = True
    End Class

    Public Class GridOptionsFind
        Public Property AllowFindPanel As Boolean = True
    End Class

    Public Class GridOptionsDetail
        Public Property ShowDetailTabs As Boolean = True
    End Class

    Public Class GridOptionsCustomization
        Public Property AllowQuickHideColumns As Boolean = True
    End Class

    ''' <summary>The editor of the cell being edited; setting Properties.ReadOnly in ShownEditor stops the edit.</summary>
    Public Class GridCellEditor
        Public ReadOnly Property Properties As New RepositoryItem
    End Class

    Public Class GridView
        Inherits BaseView
        Private WithEvents Table As New DataGridView With {.VirtualMode = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AutoGenerateColumns = False, .MultiSelect = False,
            .BackgroundColor = SystemColors.Window, .RowHeadersWidth = 24}
        Private ReadOnly _shown As New List(Of GridColumn)
        Private ReadOnly _checked As New HashSet(Of Object)
        Private _showing As Boolean

        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property OptionsView As New GridOptionsView
        Public ReadOnly Property OptionsFind As New GridOptionsFind
        Public ReadOnly Property OptionsDetail As New GridOptionsDetail
        Public ReadOnly Property OptionsCustomization As New GridOptionsCustomization
        Public ReadOnly Property SortInfo As New DXCollection(Of GridColumnSortInfo)
        Public ReadOnly Property GroupSummary As New DXCollection(Of GridSummaryItem)
        Public Property GroupPanelText As String = ""
        Public Property ActiveEditor As GridCellEditor
        Public Event ShownEditor As EventHandler

        ''' <summary>Kept; the stand-in shows no group rows.</summary>
        Public Property GroupCount As Integer

        Public Function IsGroupRow(rowHandle As Integer) As Boolean
            Return rowHandle < 0
        End Function

        ''' <summary>The rows checked in the selector column (CheckBoxRowSelect), else the selected rows.</summary>
        Public Function GetSelectedRows() As Integer()
            If OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect Then
                Return Enumerable.Range(0, RowCount).Where(Function(h) _checked.Contains(GetRow(h))).ToArray()
            End If
            Return Table.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) r.Index).OrderBy(Function(h) h).ToArray()
        End Function

        Public Sub BestFitColumns()
            Table.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        Friend Overrides ReadOnly Property ViewControl As Control
            Get
                Return Table
            End Get
        End Property

        Protected Overrides Function SortColumns() As IEnumerable(Of GridColumnSortInfo)
            Return SortInfo
        End Function

        Private ReadOnly Property Selector As Boolean
            Get
                Return OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
            End Get
        End Property

        Friend Overrides Sub Rebuild()
            _showing = True
            Table.Rows.Clear()
            Table.Columns.Clear()
            _shown.Clear()
            _shown.AddRange(Columns.Where(Function(c) c.Visible).OrderBy(Function(c) c.VisibleIndex))
            Table.RowHeadersVisible = OptionsView.ShowIndicator
            Table.MultiSelect = OptionsSelection.MultiSelect
            If Selector Then Table.Columns.Add(New DataGridViewCheckBoxColumn With {.Width = 24, .HeaderText = ""})
            For Each c In _shown
                Dim col As DataGridViewColumn
                If TypeOf c.ColumnEdit Is RepositoryItemCheckEdit Then
                    col = New DataGridViewCheckBoxColumn
                ElseIf TypeOf c.ColumnEdit Is RepositoryItemPictureEdit OrElse (TypeOf c.ColumnEdit Is RepositoryItemImageComboBox AndAlso TypeOf CType(c.ColumnEdit, RepositoryItemImageComboBox).SmallImages Is ImageCollection) Then
                    col = New DataGridViewImageColumn With {.ImageLayout = DataGridViewImageCellLayout.Zoom}
                ElseIf TypeOf c.ColumnEdit Is RepositoryItemHyperLinkEdit Then
                    col = New DataGridViewLinkColumn
                Else
                    col = New DataGridViewTextBoxColumn
                End If
                col.HeaderText = If(String.IsNullOrEmpty(c.Caption), c.FieldName, c.Caption)
                col.ToolTipText = c.ToolTip
                col.ReadOnly = Not OptionsBehavior.Editable OrElse Not c.OptionsColumn.AllowEdit OrElse c.OptionsColumn.ReadOnly OrElse (c.ColumnEdit IsNot Nothing AndAlso c.ColumnEdit.ReadOnly)
                If c.Width > 0 Then col.Width = c.Width
                Table.Columns.Add(col)
            Next
            Table.RowCount = RowCount
            _showing = False
            ShowFocus()
        End Sub

        Protected Overrides Sub ShowFocus()
            If FocusedRowHandle < 0 OrElse FocusedRowHandle >= Table.RowCount OrElse Table.Columns.Count = 0 Then Return
            _showing = True
            Table.ClearSelection()
            Table.Rows(FocusedRowHandle).Selected = True
            Table.CurrentCell = Table.Rows(FocusedRowHandle).Cells(Table.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.Visible).Index)
            _showing = False
        End Sub

        Protected Overrides Sub ShowValues()
            If Table.RowCount <> RowCount Then Table.RowCount = RowCount
            Table.Invalidate()
        End Sub

        Private Function ColumnAt(index As Integer) As GridColumn
            Dim i = If(Selector, index - 1, index)
            Return If(i >= 0 AndAlso i < _shown.Count, _shown(i), Nothing)
        End Function

        Private Sub Table_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs) Handles Table.CellValueNeeded
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing Then
                e.Value = _checked.Contains(GetRow(e.RowIndex))
            Else
                e.Value = Display(c, GetRowCellValue(e.RowIndex, c))
            End If
        End Sub

        Private Sub Table_CellValuePushed(sender As Object, e As DataGridViewCellValueEventArgs) Handles Table.CellValuePushed
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing Then
                If CBool(e.Value) Then _checked.Add(GetRow(e.RowIndex)) Else _checked.Remove(GetRow(e.RowIndex))
            Else
                SetRowCellValue(e.RowIndex, c, e.Value)
            End If
        End Sub

        Private Sub Table_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles Table.CellBeginEdit
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing Then Return
            ActiveEditor = New GridCellEditor
            RaiseEvent ShownEditor(Me, EventArgs.Empty)
            If ActiveEditor.Properties.ReadOnly Then e.Cancel = True
        End Sub

        ''' <summary>A check box cell commits at once, as the grid's check editors do.</summary>
        Private Sub Table_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles Table.CurrentCellDirtyStateChanged
            If Table.IsCurrentCellDirty AndAlso TypeOf Table.CurrentCell Is DataGridViewCheckBoxCell Then Table.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub

        Private Sub Table_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles Table.CellClick
            If e.RowIndex < 0 Then Return
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing Then
                SetFocusFromControl(e.RowIndex)
            Else
                CellClicked(e.RowIndex, c)
            End If
        End Sub

        Private Sub Table_CurrentCellChanged(sender As Object, e As EventArgs) Handles Table.CurrentCellChanged
            If Not _showing AndAlso Table.CurrentCell IsNot Nothing Then SetFocusFromControl(Table.CurrentCell.RowIndex)
        End Sub

        Private Sub Table_DoubleClick(sender As Object, e As EventArgs) Handles Table.DoubleClick
            RaiseDoubleClick(e)
        End Sub

        Private Sub Table_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles Table.DataError
            e.ThrowException = False
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Layout

    Public Enum LayoutViewMode
        SingleRecord
        Row
        Column
        MultiRow
        MultiColumn
        Carousel
    End Enum

    Public Enum FieldTextAlignMode
        AlignGlobal
        AlignInGroups
        AutoSize
        CustomSize
    End Enum

    Public Enum ScrollBarOrientation
        [Default]
        Horizontal
        Vertical
    End Enum

    Public Enum SortFilterButtonShowMode
        [Default]
        [Nothing]
        MenuOnly
        ButtonOnly
    End Enum

    Public Class LayoutViewOptionsCustomization
        Public Property AllowFilter As Boolean = True
        Public Property AllowSort As Boolean = True
    End Class

    Public Class LayoutViewOptionsItemText
        Public Property AlignMode As FieldTextAlignMode
        Public Property TextToControlDistance As Integer = 5
    End Class

    Public Class LayoutViewOptionsMultiRecordMode
        Public Property MaxCardColumns As Integer
        Public Property MaxCardRows As Integer
        Public Property MultiRowScrollBarOrientation As ScrollBarOrientation
    End Class

    Public Class LayoutViewOptionsView
        Public Property AnimationType As GridAnimationType
        Public Property ShowCardCaption As Boolean = True
        Public Property ShowHeaderPanel As Boolean = True
        Public Property ViewMode As LayoutViewMode
    End Class

    Public Class LayoutViewField
        Inherits XtraLayout.LayoutControlItem
        Public Property EditorPreferredWidth As Integer
    End Class

    Public Class LayoutViewCard
        Inherits XtraLayout.LayoutControlGroup
        Public Property ExpandButtonLocation As GroupElementLocation
        Public Property HeaderButtonsLocation As Locations
    End Class

    Public Class LayoutView
        Inherits BaseView
        Private ReadOnly Cards As New FlowLayoutPanel With {.AutoScroll = True, .BackColor = SystemColors.ControlDark}
        Private ReadOnly _cardControls As New List(Of Panel)

        Public Property CardMinSize As Size
        Public Property TemplateCard As LayoutViewCard
        Public ReadOnly Property HiddenItems As New DXCollection(Of XtraLayout.BaseLayoutItem)
        Public ReadOnly Property OptionsCustomization As New LayoutViewOptionsCustomization
        Public ReadOnly Property OptionsItemText As New LayoutViewOptionsItemText
        Public ReadOnly Property OptionsMultiRecordMode As New LayoutViewOptionsMultiRecordMode
        Public ReadOnly Property OptionsView As New LayoutViewOptionsView

        Friend Overrides ReadOnly Property ViewControl As Control
            Get
                Return Cards
            End Get
        End Property

        Private Iterator Function ShownColumns() As IEnumerable(Of LayoutViewColumn)
            For Each c In Columns.OfType(Of LayoutViewColumn)
                If c.Visible AndAlso (c.LayoutViewField Is Nothing OrElse Not HiddenItems.Contains(c.LayoutViewField)) Then Yield c
            Next
        End Function

        ''' <summary>One card per row; a field sits where the template card has it, its caption before it.</summary>
        Friend Overrides Sub Rebuild()
            Cards.SuspendLayout()
            Cards.Controls.Clear()
            _cardControls.Clear()
            For h = 0 To RowCount - 1
                Dim handle = h
                Dim card As New Panel With {.BorderStyle = BorderStyle.FixedSingle, .BackColor = SystemColors.Window, .Margin = New Padding(4),
                    .Size = If(CardMinSize.IsEmpty, New Size(260, 180), CardMinSize)}
                Dim y = 4
                For Each c In ShownColumns()
                    Dim f = c.LayoutViewField
                    Dim location = If(f Is Nothing OrElse f.Size.IsEmpty, New Point(4, y), f.Location)
                    Dim size = If(f Is Nothing OrElse f.Size.IsEmpty, New Size(card.Width - 10, 20), f.Size)
                    y = Math.Max(y, location.Y + size.Height + 2)
                    Dim textWidth = 0
                    If f IsNot Nothing AndAlso f.TextVisible AndAlso f.TextSize.Width > 0 Then
                        textWidth = f.TextSize.Width + f.TextToControlDistance
                        card.Controls.Add(New Label With {.Text = c.Caption, .Location = location, .Size = New Size(f.TextSize.Width, size.Height)})
                    End If
                    Dim editor = CreateEditor(c, handle)
                    editor.Location = New Point(location.X + textWidth, location.Y)
                    editor.Size = New Size(Math.Max(size.Width - textWidth, 10), size.Height)
                    editor.Tag = c
                    card.Controls.Add(editor)
                Next
                card.Height = Math.Max(card.Height, y + 4)
                AddHandler card.Click, Sub() FocusCard(handle)
                _cardControls.Add(card)
                Cards.Controls.Add(card)
            Next
            Cards.ResumeLayout()
            ShowValues()
            ShowFocus()
        End Sub

        Private Function CreateEditor(c As LayoutViewColumn, handle As Integer) As Control
            Dim item = c.ColumnEdit
            Dim editor As Control
            If TypeOf item Is RepositoryItemCheckEdit Then
                editor = New CheckBox With {.AutoCheck = False}
            ElseIf TypeOf item Is RepositoryItemPictureEdit Then
                editor = New PictureBox With {.SizeMode = PictureBoxSizeMode.Zoom}
            ElseIf TypeOf item Is RepositoryItemHyperLinkEdit Then
                editor = New HyperLinkEdit
            ElseIf TypeOf item Is RepositoryItemMemoEdit Then
                editor = New MemoEdit With {.ReadOnly = True, .BorderStyle = BorderStyle.None, .ScrollBars = ScrollBars.None, .Cursor = Cursors.Hand}
            Else
                editor = New Label
            End If
            If c.AppearanceCell.Options.UseFont AndAlso c.AppearanceCell.Font IsNot Nothing Then editor.Font = c.AppearanceCell.Font
            If item IsNot Nothing Then
                AddHandler editor.Click, Sub(sender, e)
                                             FocusCard(handle)
                                             item.RaiseClick(sender, e)
                                         End Sub
            Else
                AddHandler editor.Click, Sub() FocusCard(handle)
            End If
            Return editor
        End Function

        Private Sub FocusCard(handle As Integer)
            SetFocusFromControl(handle)
            ShowFocus()
        End Sub

        Protected Overrides Sub ShowFocus()
            For i = 0 To _cardControls.Count - 1
                _cardControls(i).BackColor = If(i = FocusedRowHandle, SystemColors.GradientInactiveCaption, SystemColors.Window)
            Next
            If FocusedRowHandle >= 0 AndAlso FocusedRowHandle < _cardControls.Count Then Cards.ScrollControlIntoView(_cardControls(FocusedRowHandle))
        End Sub

        ''' <summary>Puts each row's current values into its card.</summary>
        Protected Overrides Sub ShowValues()
            If _cardControls.Count <> RowCount Then
                Rebuild()
                Return
            End If
            For h = 0 To _cardControls.Count - 1
                For Each editor As Control In _cardControls(h).Controls
                    Dim c = TryCast(editor.Tag, GridColumn)
                    If c Is Nothing Then Continue For
                    Dim v = Display(c, GetRowCellValue(h, c))
                    If TypeOf editor Is CheckBox Then
                        CType(editor, CheckBox).Checked = v IsNot Nothing AndAlso CBool(v)
                    ElseIf TypeOf editor Is PictureBox Then
                        CType(editor, PictureBox).Image = TryCast(v, Image)
                    ElseIf TypeOf editor Is HyperLinkEdit Then
                        CType(editor, HyperLinkEdit).EditValue = v
                    Else
                        editor.Text = If(v Is Nothing, "", v.ToString())
                    End If
                Next
            Next
        End Sub
    End Class
End Namespace

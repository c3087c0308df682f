' Stand-in for DevExpress (DevExpress.XtraGrid): not served, written from the members the project's files use.
' A GridView shows the rows of the grid's DataSource in a DataGridView, a LayoutView shows them as cards; both answer
' the row and cell calls the program makes. Row handles follow the view's sort order; unbound columns keep their
' values per row (a constant UnboundExpression is their first value).
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace DevExpress.XtraGrid

    Public Class GridSummaryItem
        Public Sub New(summaryType As SummaryItemType, fieldName As String, displayFormat As String)
            Me.SummaryType = summaryType
            Me.FieldName = fieldName
            Me.DisplayFormat = displayFormat
        End Sub
        Public Property SummaryType As SummaryItemType
        Public Property FieldName As String
        Public Property DisplayFormat As String
    End Class

    Public Class GridColumnSummaryItem
        Inherits GridSummaryItem
        Public Sub New(summaryType As SummaryItemType, fieldName As String, displayFormat As String)
            MyBase.New(summaryType, fieldName, displayFormat)
        End Sub
    End Class

    Public Class GridGroupSummaryItem
        Inherits GridSummaryItem
        Public Sub New(summaryType As SummaryItemType, fieldName As String, showInGroupColumnFooter As GridColumn, displayFormat As String)
            MyBase.New(summaryType, fieldName, displayFormat)
            Me.ShowInGroupColumnFooter = showInGroupColumnFooter
        End Sub
        Public Property ShowInGroupColumnFooter As GridColumn
    End Class

    Public Class GridLevelNode
        Public Property LevelTemplate As BaseView
        Public Property RelationName As String = ""
    End Class

    Public Class GridLevelTree
        Public ReadOnly Property Nodes As New DXCollection(Of GridLevelNode)
    End Class

    ''' <summary>Holds its main view's control and hands it the rows of DataSource.</summary>
    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize
        Private _dataSource As Object
        Private _mainView As BaseView

        Public ReadOnly Property ViewCollection As New DXCollection(Of BaseView)
        Public ReadOnly Property LevelTree As New GridLevelTree
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection
        Public Property MenuManager As Object
        Public Property ShowOnlyPredefinedDetails As Boolean

        Public Property MainView As BaseView
            Get
                Return _mainView
            End Get
            Set(value As BaseView)
                If _mainView IsNot Nothing Then Controls.Remove(_mainView.ViewControl)
                _mainView = value
                If value Is Nothing Then Return
                value.GridControl = Me
                value.ViewControl.Dock = DockStyle.Fill
                value.ViewControl.ContextMenuStrip = ContextMenuStrip
                Controls.Add(value.ViewControl)
                value.SetDataSource(_dataSource)
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                If _mainView IsNot Nothing Then _mainView.SetDataSource(value)
            End Set
        End Property

        ''' <summary>Reads the rows of DataSource again.</summary>
        Public Sub RefreshDataSource()
            If _mainView IsNot Nothing Then _mainView.SetDataSource(_dataSource)
        End Sub

        Friend Sub RaiseDoubleClick(e As EventArgs)
            OnDoubleClick(e)
        End Sub

        Protected Overrides Sub OnContextMenuStripChanged(e As EventArgs)
            MyBase.OnContextMenuStripChanged(e)
            If _mainView IsNot Nothing Then _mainView.ViewControl.ContextMenuStrip = ContextMenuStrip
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _mainView IsNot Nothing Then _mainView.Rebuild()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns

    Public Class OptionsColumn
        Public Property AllowEdit As Boolean = True
        Public Property AllowFocus As Boolean = True
        Public Property AllowSort As DefaultBoolean
        Public Property AllowGroup As DefaultBoolean
        Public Property AllowMove As Boolean = True
        Public Property AllowShowHide As Boolean = True
        Public Property ShowInCustomizationForm As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class OptionsField
        Public Property SortFilterButtonShowMode As Views.Layout.SortFilterButtonShowMode
    End Class

    Public Class OptionsColumnFilter
        Public Property AllowAutoFilter As Boolean = True
        Public Property AllowFilter As Boolean = True
    End Class

    Public Class GridColumn
        Inherits Component
        Public Property Name As String = ""
        Public Property Caption As String = ""
        Public Property FieldName As String = ""
        Public Property ColumnEdit As RepositoryItem
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer
        Public Property ToolTip As String = ""
        Public Property UnboundType As UnboundColumnType
        Public Property UnboundExpression As String = ""
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property OptionsColumn As New OptionsColumn
        Public ReadOnly Property AppearanceCell As New AppearanceObject
        Public ReadOnly Property Summary As New DXCollection(Of GridSummaryItem)

        ''' <summary>The value an unbound cell starts with: its constant expression ('text', True, a number), else Nothing.</summary>
        Friend Function UnboundStartValue() As Object
            Dim expr = If(UnboundExpression, "").Trim()
            If expr = "" Then Return Nothing
            If expr.Length >= 2 AndAlso expr.StartsWith("'") AndAlso expr.EndsWith("'") Then Return expr.Substring(1, expr.Length - 2).Replace("''", "'")
            Select Case UnboundType
                Case UnboundColumnType.Boolean : Return CBool(expr)
                Case UnboundColumnType.Integer : Return CInt(expr)
                Case UnboundColumnType.Decimal : Return CDec(expr)
                Case Else : Return expr
            End Select
        End Function
    End Class

    Public Class LayoutViewColumn
        Inherits GridColumn
        Public Sub New()
            Visible = True
        End Sub
        Public Property LayoutViewField As Views.Layout.LayoutViewField
        Public Property CustomizationCaption As String = ""
        Public ReadOnly Property OptionsField As New OptionsField
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter
    End Class

    Public Class GridColumnSortInfo
        Public Sub New(column As GridColumn, sortOrder As ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As ColumnSortOrder
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum GridAnimationType
        [Default]
        AnimateAllContent
        AnimateFocusedItem
        NeverAnimate
    End Enum

    ''' <summary>The rows and cells of a grid view over the grid's DataSource.</summary>
    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Private _list As IList = New ArrayList
        Private _order As New List(Of Integer)
        Private _focused As Integer = -1
        Private ReadOnly _unbound As New Dictionary(Of Tuple(Of Object, GridColumn), Object)
        Private _bindingList As IBindingList
        Private _fields As PropertyDescriptorCollection = PropertyDescriptorCollection.Empty
        Friend _initializing As Boolean

        Public Property Name As String = ""
        Public Property GridControl As GridControl
        Public ReadOnly Property Columns As New DXCollection(Of GridColumn)
        Public Event DoubleClick As EventHandler

        ''' <summary>The Windows Forms control that shows the view.</summary>
        Friend MustOverride ReadOnly Property ViewControl As Control
        ''' <summary>Shows the rows and columns again.</summary>
        Friend MustOverride Sub Rebuild()
        ''' <summary>Shows the focused row as focused.</summary>
        Protected MustOverride Sub ShowFocus()
        ''' <summary>Shows changed values of the rows.</summary>
        Protected MustOverride Sub ShowValues()

        Protected Overridable Function SortColumns() As IEnumerable(Of GridColumnSortInfo)
            Return Enumerable.Empty(Of GridColumnSortInfo)()
        End Function

        Friend Sub SetDataSource(dataSource As Object)
            If _bindingList IsNot Nothing Then RemoveHandler _bindingList.ListChanged, AddressOf OnListChanged
            _list = If(dataSource Is Nothing, New ArrayList, TryCast(ListBindingHelper.GetList(dataSource, ""), IList))
            If _list Is Nothing Then _list = New ArrayList
            _bindingList = TryCast(_list, IBindingList)
            _fields = ListBindingHelper.GetListItemProperties(_list)
            If _bindingList IsNot Nothing Then AddHandler _bindingList.ListChanged, AddressOf OnListChanged
            Reorder()
            _focused = If(RowCount > 0, 0, -1)
            If Not _initializing Then Rebuild()
        End Sub

        ''' <summary>Rows added, removed or changed in the data source (from any thread) show in the view.</summary>
        Private Sub OnListChanged(sender As Object, e As ListChangedEventArgs)
            Dim c = ViewControl
            If c.IsHandleCreated AndAlso c.InvokeRequired Then
                c.BeginInvoke(New Action(Sub() OnListChanged(sender, e)))
                Return
            End If
            If e.ListChangedType = ListChangedType.ItemChanged Then
                ShowValues()
            Else
                _fields = ListBindingHelper.GetListItemProperties(_list)
                Reorder()
                If _focused >= RowCount Then _focused = RowCount - 1
                If _focused < 0 AndAlso RowCount > 0 Then _focused = 0
                Rebuild()
            End If
        End Sub

        Private Sub Reorder()
            _order = Enumerable.Range(0, _list.Count).ToList()
            Dim sorts = SortColumns().Where(Function(s) s.SortOrder <> ColumnSortOrder.None).ToList()
            If sorts.Count = 0 Then Return
            _order.Sort(Function(a, b)
                            For Each s In sorts
                                Dim r = Comparer.Default.Compare(Normal(ValueOf(_list(a), s.Column)), Normal(ValueOf(_list(b), s.Column)))
                                If r <> 0 Then Return If(s.SortOrder = ColumnSortOrder.Descending, -r, r)
                            Next
                            Return a.CompareTo(b)
                        End Function)
        End Sub

        Private Shared Function Normal(v As Object) As Object
            Return If(TypeOf v Is DBNull, Nothing, v)
        End Function

#Region "Rows"
        Public ReadOnly Property RowCount As Integer
            Get
                Return _order.Count
            End Get
        End Property

        Public Property FocusedRowHandle As Integer
            Get
                Return _focused
            End Get
            Set(value As Integer)
                If RowCount = 0 Then Return
                _focused = Math.Max(0, Math.Min(value, RowCount - 1))
                ShowFocus()
            End Set
        End Property

        ''' <summary>Focus set by the view's control (a click), shown already.</summary>
        Friend Sub SetFocusFromControl(rowHandle As Integer)
            If rowHandle >= 0 AndAlso rowHandle < RowCount Then _focused = rowHandle
        End Sub

        Friend Function GetRow(rowHandle As Integer) As Object
            If rowHandle < 0 OrElse rowHandle >= RowCount Then Return Nothing
            Return _list(_order(rowHandle))
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(_focused)
        End Function

        Public Function GetDataRow(rowHandle As Integer) As DataRow
            Dim r = TryCast(GetRow(rowHandle), DataRowView)
            Return If(r Is Nothing, Nothing, r.Row)
        End Function


        Public Function GetDataSourceRowIndex(rowHandle As Integer) As Integer
            Return If(rowHandle >= 0 AndAlso rowHandle < RowCount, _order(rowHandle), -1)
        End Function

        Public Function GetFocusedDataSourceRowIndex() As Integer
            Return GetDataSourceRowIndex(_focused)
        End Function

        Public Function GetRowHandle(dataSourceIndex As Integer) As Integer
            Return _order.IndexOf(dataSourceIndex)
        End Function

        Public Sub MoveBy(delta As Integer)
            FocusedRowHandle = _focused + delta
        End Sub

        Public Sub MoveLast()
            FocusedRowHandle = RowCount - 1
        End Sub

#End Region

#Region "Cells"
        Public Function GetRowCellValue(rowHandle As Integer, column As GridColumn) As Object
            Dim row = GetRow(rowHandle)
            Return If(row Is Nothing, Nothing, ValueOf(row, column))
        End Function

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Return GetRowCellValue(rowHandle, ColumnFor(fieldName))
        End Function

        Public Function GetFocusedRowCellValue(column As GridColumn) As Object
            Return GetRowCellValue(_focused, column)
        End Function


        Public Sub SetRowCellValue(rowHandle As Integer, column As GridColumn, value As Object)
            Dim row = GetRow(rowHandle)
            If row Is Nothing Then Return
            If IsUnbound(column) Then
                _unbound(Tuple.Create(row, column)) = value
            Else
                Dim drv = TryCast(row, DataRowView)
                If drv IsNot Nothing Then
                    drv.Row(column.FieldName) = If(value, DBNull.Value)
                Else
                    Dim target = row
                    Dim parts = column.FieldName.Split("."c)
                    For i = 0 To parts.Length - 2
                        target = TypeDescriptor.GetProperties(target)(parts(i)).GetValue(target)
                    Next
                    Dim p = TypeDescriptor.GetProperties(target)(parts.Last())
                    p.SetValue(target, If(value Is Nothing, Nothing, Convert.ChangeType(value, If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType))))
                End If
            End If
            ShowValues()
        End Sub


        Public Sub SetFocusedRowCellValue(column As GridColumn, value As Object)
            SetRowCellValue(_focused, column, value)
        End Sub


        ''' <summary>The view's column for a field, or a free column for a field the view does not show.</summary>
        Private Function ColumnFor(fieldName As String) As GridColumn
            Return If(Columns.FirstOrDefault(Function(c) c.FieldName = fieldName), New GridColumn With {.FieldName = fieldName})
        End Function

        ''' <summary>Unbound: an unbound type on a field the data source does not have.</summary>
        Private Function IsUnbound(column As GridColumn) As Boolean
            If column.UnboundType = UnboundColumnType.Bound Then Return False
            Return _fields.Find(column.FieldName.Split("."c)(0), True) Is Nothing
        End Function

        Friend Function ValueOf(row As Object, column As GridColumn) As Object
            If column Is Nothing Then Return Nothing
            If IsUnbound(column) Then
                Dim v As Object = Nothing
                If _unbound.TryGetValue(Tuple.Create(row, column), v) Then Return v
                Return column.UnboundStartValue()
            End If
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then
                Return If(drv.Row.Table.Columns.Contains(column.FieldName), drv(column.FieldName), Nothing)
            End If
            Dim value = row
            For Each part In column.FieldName.Split("."c)
                If value Is Nothing Then Return Nothing
                Dim p = TypeDescriptor.GetProperties(value)(part)
                If p Is Nothing Then Return Nothing
                value = p.GetValue(value)
            Next
            Return value
        End Function
#End Region

        ''' <summary>A click on a cell shown with a repository item raises the item's Click, with an editor holding the value as sender.</summary>
        Friend Sub CellClicked(rowHandle As Integer, column As GridColumn)
            SetFocusFromControl(rowHandle)
            Dim item = column.ColumnEdit
            If item Is Nothing Then Return
            Dim value = GetRowCellValue(rowHandle, column)
            Dim editor As Object
            If TypeOf item Is RepositoryItemHyperLinkEdit Then
                editor = New HyperLinkEdit With {.EditValue = value}
            ElseIf TypeOf item Is RepositoryItemMemoEdit Then
                editor = New MemoEdit With {.EditValue = value}
            ElseIf TypeOf item Is RepositoryItemCheckEdit Then
                editor = New CheckEdit With {.EditValue = value}
            Else
                editor = New TextEdit With {.EditValue = value}
            End If
            item.RaiseClick(editor, EventArgs.Empty)
        End Sub

        Friend Sub RaiseDoubleClick(e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
            If GridControl IsNot Nothing Then GridControl.RaiseDoubleClick(e)
        End Sub

        ''' <summary>The text or image a cell shows for its value.</summary>
        Friend Shared Function Display(column As GridColumn, value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            Dim item = column.ColumnEdit
            If TypeOf item Is RepositoryItemImageComboBox Then
                Dim combo = CType(item, RepositoryItemImageComboBox)
                Dim entry = combo.ItemFor(value)
                Dim images = TryCast(combo.SmallImages, ImageCollection)
                If entry IsNot Nothing AndAlso images IsNot Nothing AndAlso entry.ImageIndex >= 0 AndAlso entry.ImageIndex < images.Images.Count Then Return images.Images(entry.ImageIndex)
                Return If(entry Is Nothing, value.ToString(), entry.Description)
            End If
            If TypeOf item Is RepositoryItemPictureEdit Then
                If TypeOf value Is Byte() Then Return Image.FromStream(New IO.MemoryStream(CType(value, Byte())))
                Return TryCast(value, Image)
            End If
            If TypeOf item Is RepositoryItemCheckEdit Then Return CBool(value)
            If TypeOf item Is RepositoryItemProgressBar Then Return String.Format("{0}%", value)
            If Not String.IsNullOrEmpty(column.DisplayFormat.FormatString) AndAlso TypeOf value Is IFormattable Then
                Dim f = column.DisplayFormat.FormatString
                Return If(f.Contains("{"), String.Format(f, value), CType(value, IFormattable).ToString(f, Nothing))
            End If
            Return value
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Reorder()
            Rebuild()
        End Sub
    End Class

End Namespace

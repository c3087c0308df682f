' Stand-in for DevExpress (DevExpress.XtraLayout): not served, written from the members the project's files use.
' The designers give every control its place; the layout control keeps it, shows each item's caption beside its
' control and hides the controls of items set to LayoutVisibility.Never (or in a group set so). The space of the rows
' that hold only hidden items is taken out, the rows below move up, and the control scrolls to what does not fit.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraLayout.Utils

Namespace DevExpress.XtraLayout.Utils
    Public Enum LayoutVisibility
        Always
        Never
        OnlyInCustomization
        OnlyInRuntime
    End Enum

    Public Structure Padding
        Public Sub New(left As Integer, right As Integer, top As Integer, bottom As Integer)
            Me.Left = left
            Me.Right = right
            Me.Top = top
            Me.Bottom = bottom
        End Sub
        Public Property Left As Integer
        Public Property Right As Integer
        Public Property Top As Integer
        Public Property Bottom As Integer
    End Structure
End Namespace

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        [Default]
        SupportHorzAlignment
        Custom
    End Enum

    Public Class OptionsItemText
        Public Property TextToControlDistance As Integer
    End Class

    Public Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize
        Private _visibility As LayoutVisibility

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property CustomizationFormText As String = ""
        Public Property Location As Point
        Public Property Size As Size
        Public Property MinSize As Size
        Public Property MaxSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True
        Public Property TextLocation As Locations
        Public Property TextToControlDistance As Integer = 5
        Public Property AllowHotTrack As Boolean
        Public ReadOnly Property AppearanceItemCaption As New AppearanceObject

        Public Property Visibility As LayoutVisibility
            Get
                Return _visibility
            End Get
            Set(value As LayoutVisibility)
                _visibility = value
                Show(value <> LayoutVisibility.Never)
                Dim layout = Owner()
                If layout IsNot Nothing Then layout.Relayout()
            End Set
        End Property

        ''' <summary>Shows or hides what the item holds.</summary>
        Friend Overridable Sub Show(visible As Boolean)
        End Sub

        ''' <summary>The layout control that holds the item's controls.</summary>
        Friend Overridable Function Owner() As LayoutControl
            Return Nothing
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Private _control As Control
        Friend Caption As Label

        Public Property Control As Control
            Get
                Return _control
            End Get
            Set(value As Control)
                _control = value
                If value IsNot Nothing AndAlso Visibility = LayoutVisibility.Never Then value.Visible = False
            End Set
        End Property

        Friend Overrides Sub Show(visible As Boolean)
            If _control IsNot Nothing Then _control.Visible = visible
            If Caption IsNot Nothing Then Caption.Visible = visible
        End Sub

        Friend Overrides Function Owner() As LayoutControl
            Return If(_control Is Nothing, Nothing, TryCast(_control.Parent, LayoutControl))
        End Function
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem
        Public ReadOnly Property Items As New DXCollection(Of BaseLayoutItem)
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DefaultBoolean
        Public Property Padding As Padding
        Public Property Visible As Boolean = True
        Public ReadOnly Property OptionsItemText As New OptionsItemText

        Friend Overrides Sub Show(visible As Boolean)
            For Each i In Items
                i.Show(visible AndAlso i.Visibility <> LayoutVisibility.Never)
            Next
        End Sub

        Friend Overrides Function Owner() As LayoutControl
            Return Items.Select(Function(i) i.Owner()).FirstOrDefault(Function(o) o IsNot Nothing)
        End Function

        ''' <summary>Each control item under the group, with whether it and every group above it are shown.</summary>
        Friend Iterator Function Shown(visible As Boolean) As IEnumerable(Of KeyValuePair(Of LayoutControlItem, Boolean))
            For Each i In Items
                Dim v = visible AndAlso i.Visibility <> LayoutVisibility.Never
                If TypeOf i Is LayoutControlItem Then Yield New KeyValuePair(Of LayoutControlItem, Boolean)(CType(i, LayoutControlItem), v)
                If TypeOf i Is LayoutControlGroup Then
                    For Each c In CType(i, LayoutControlGroup).Shown(v)
                        Yield c
                    Next
                End If
            Next
        End Function

        Friend Iterator Function AllControlItems() As IEnumerable(Of LayoutControlItem)
            For Each i In Items
                If TypeOf i Is LayoutControlItem Then Yield CType(i, LayoutControlItem)
                If TypeOf i Is LayoutControlGroup Then
                    For Each c In CType(i, LayoutControlGroup).AllControlItems()
                        Yield c
                    Next
                End If
            Next
        End Function
    End Class

    Public Class OptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Object
    End Class

    Public Class OptionsView
        Public Property UseDefaultDragAndDropRendering As Boolean = True
    End Class

    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize
        ' Where each control stood once the form was scaled, before any row was taken out.
        Private Home As Dictionary(Of Control, Integer)

        Public Sub New()
            AutoScroll = True
        End Sub

        Public Property Root As LayoutControlGroup
        Public ReadOnly Property HiddenItems As New DXCollection(Of BaseLayoutItem)
        Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm
        Public ReadOnly Property OptionsView As New OptionsView

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Adds each item's caption beside its control: left of it, or above or right of it as TextLocation says.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If Root Is Nothing Then Return
            For Each item In Root.AllControlItems()
                If item.Caption IsNot Nothing OrElse item.Control Is Nothing OrElse Not item.TextVisible OrElse String.IsNullOrEmpty(item.Text) Then Continue For
                Dim c = item.Control
                Dim w = If(item.TextSize.Width > 0, item.TextSize.Width, TextRenderer.MeasureText(item.Text, Font).Width)
                item.Caption = New Label With {.Text = item.Text, .AutoSize = False, .Size = New Size(w, 16), .Visible = item.Visibility <> LayoutVisibility.Never}
                If item.AppearanceItemCaption.Options.UseFont AndAlso item.AppearanceItemCaption.Font IsNot Nothing Then item.Caption.Font = item.AppearanceItemCaption.Font
                If item.AppearanceItemCaption.Options.UseForeColor Then item.Caption.ForeColor = item.AppearanceItemCaption.ForeColor
                If item.TextLocation = Locations.Top Then
                    item.Caption.Location = New Point(c.Left, Math.Max(c.Top - 16, 0))
                ElseIf item.TextLocation = Locations.Right Then
                    item.Caption.Location = New Point(c.Right + item.TextToControlDistance, c.Top + 3)
                    item.Caption.AutoSize = True
                Else
                    item.Caption.Location = New Point(Math.Max(c.Left - w - item.TextToControlDistance, 0), c.Top + 3)
                End If
                Controls.Add(item.Caption)
            Next
            Relayout()
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            Home = New Dictionary(Of Control, Integer)
            For Each c As Control In Controls
                Home(c) = c.Top - AutoScrollPosition.Y
            Next
            Relayout()
        End Sub

        ''' <summary>
        ''' Hides the controls of hidden items; once placed, moves each shown row up by the height of the rows above it
        ''' that hold only hidden items, with the space over each of those.
        ''' </summary>
        Friend Sub Relayout()
            If Root Is Nothing Then Return
            Dim rows As New List(Of Row)
            For Each pair In Root.Shown(Root.Visibility <> LayoutVisibility.Never)
                Dim r As New Row With {.Controls = {pair.Key.Control, pair.Key.Caption}.Where(Function(c) c IsNot Nothing AndAlso c.Parent Is Me).ToArray(), .Shown = pair.Value}
                If Not r.Shown Then Array.ForEach(r.Controls, Sub(c) c.Visible = False)
                If r.Controls.Length = 0 OrElse Home Is Nothing OrElse Not r.Controls.All(Function(c) Home.ContainsKey(c)) Then Continue For
                r.Top = Math.Max(0, r.Controls.Min(Function(c) Home(c)))
                r.Bottom = r.Controls.Max(Function(c) Home(c) + c.Height)
                rows.Add(r)
            Next
            If rows.Count = 0 Then Return
            Dim removed(rows.Max(Function(r) r.Bottom)) As Boolean
            For Each r In rows.Where(Function(x) Not x.Shown)
                Dim above = rows.Where(Function(x) x.Bottom <= r.Top).Select(Function(x) x.Bottom).DefaultIfEmpty(0).Max()
                For y = above To r.Bottom - 1 : removed(y) = True : Next
            Next
            For Each r In rows.Where(Function(x) x.Shown)
                For y = r.Top To r.Bottom - 1 : removed(y) = False : Next
            Next
            For Each r In rows
                Dim shift = Enumerable.Range(0, r.Top).Count(Function(y) removed(y))
                For Each c In r.Controls.Where(Function(x) x.Dock = DockStyle.None)
                    c.Top = Home(c) - shift + AutoScrollPosition.Y
                Next
            Next
        End Sub

        Private Class Row
            Public Controls As Control()
            Public Shown As Boolean
            Public Top, Bottom As Integer
        End Class
    End Class
End Namespace

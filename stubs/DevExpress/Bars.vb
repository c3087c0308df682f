' Stand-in for DevExpress (DevExpress.XtraBars, DevExpress.XtraBars.Ribbon): not served, written from the members the
' project's files use. Ribbons and bars show their items on a ToolStrip; a click raises the item's ItemClick.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars

    Public Enum BarDockStyle
        None
        Left
        Top
        Right
        Bottom
        Standalone
    End Enum

    Public Enum BarItemLinkAlignment
        [Default]
        Left
        Right
        Near
        Far
    End Enum

    Public Enum BarItemPaintStyle
        Standard
        Caption
        CaptionGlyph
        CaptionInMenu
    End Enum

    Public Enum BarStaticItemSize
        None
        Content
        Spring
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As BarItem
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class BarItemImageOptions
        Public Property Image As Image
        Public Property LargeImage As Image
        Public Property LargeImageIndex As Integer = -1
        Public Property AllowGlyphSkinning As DefaultBoolean
    End Class

    ''' <summary>An item of a ribbon or bar. Each place it is linked shows one ToolStrip item that follows its Caption and Enabled.</summary>
    Public Class BarItem
        Inherits Component
        Private _caption As String = ""
        Private _enabled As Boolean = True
        Private ReadOnly _links As New List(Of ToolStripItem)

        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property SuperTip As SuperToolTip
        Public ReadOnly Property ImageOptions As New BarItemImageOptions
        ''' <summary>The ribbon or bar manager whose LargeImages the item's image index points into.</summary>
        Friend Property Images As Func(Of Object)
        Public Event ItemClick As ItemClickEventHandler

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                For Each l In _links
                    l.Text = value
                Next
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                For Each l In _links
                    l.Enabled = value
                Next
            End Set
        End Property

        Public Property LargeImageIndex As Integer
            Get
                Return ImageOptions.LargeImageIndex
            End Get
            Set(value As Integer)
                ImageOptions.LargeImageIndex = value
            End Set
        End Property

        Public Sub PerformClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
        End Sub

        Protected Overridable Function CreateToolStripItem() As ToolStripItem
            Dim b As New ToolStripButton
            AddHandler b.Click, Sub() PerformClick()
            Return b
        End Function

        ''' <summary>A new ToolStrip item showing this item.</summary>
        Friend Function CreateLink() As ToolStripItem
            Dim l = CreateToolStripItem()
            l.Text = _caption
            l.Enabled = _enabled
            l.Name = Name
            If SuperTip IsNot Nothing Then l.ToolTipText = SuperTip.ToString()
            Dim img = If(ImageOptions.LargeImage, ImageOptions.Image)
            Dim col As ImageCollection = Nothing
            If Images IsNot Nothing Then col = TryCast(Images.Invoke(), ImageCollection)
            If img Is Nothing AndAlso col IsNot Nothing AndAlso LargeImageIndex >= 0 AndAlso LargeImageIndex < col.Images.Count Then img = col.Images(LargeImageIndex)
            If img IsNot Nothing Then
                l.Image = img
                l.TextImageRelation = TextImageRelation.ImageAboveText
                l.ImageScaling = ToolStripItemImageScaling.None
            End If
            _links.Add(l)
            Return l
        End Function
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarLargeButtonItem
        Inherits BarButtonItem
    End Class

    Public Class BarStaticItem
        Inherits BarItem
        Public Property Alignment As BarItemLinkAlignment
        Public Shadows Property AutoSize As BarStaticItemSize
        Public ReadOnly Property ItemAppearance As New StateAppearances
        Public Property PaintStyle As BarItemPaintStyle
        Public Property TextAlignment As StringAlignment
        Public Property Width As Integer

        Protected Overrides Function CreateToolStripItem() As ToolStripItem
            Dim l As New ToolStripLabel
            If ItemAppearance.Normal.Options.UseFont AndAlso ItemAppearance.Normal.Font IsNot Nothing Then l.Font = ItemAppearance.Normal.Font
            If Alignment = BarItemLinkAlignment.Right OrElse Alignment = BarItemLinkAlignment.Far Then l.Alignment = ToolStripItemAlignment.Right
            Return l
        End Function
    End Class

    Public Class LinkPersistInfo
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As BarItem
    End Class

    Public Class BarOptions
        Public Property AllowQuickCustomization As Boolean = True
        Public Property DrawDragBorder As Boolean = True
        Public Property MultiLine As Boolean
        Public Property UseWholeRow As Boolean
    End Class

    Public Class Bar
        Public Property BarName As String = ""
        Public Property Text As String = ""
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle
        Public Property Visible As Boolean = True
        Public ReadOnly Property OptionsBar As New BarOptions
        Public ReadOnly Property LinksPersistInfo As New DXCollection(Of LinkPersistInfo)
    End Class

    ''' <summary>The strip of the form a bar docks into.</summary>
    Public Class BarDockControl
        Inherits Panel
    End Class

    ''' <summary>Puts each visible bar, as a ToolStrip, into the dock control on its side when initialization ends.</summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property Bars As New DXCollection(Of Bar)
        Public ReadOnly Property DockControls As New DXCollection(Of BarDockControl)
        Public ReadOnly Property Items As New DXCollection(Of BarItem)
        Public ReadOnly Property RepositoryItems As New XtraEditors.Repository.RepositoryItemCollection
        Public Property Form As Control
        Public Property LargeImages As Object
        Public Property MainMenu As Bar
        Public Property MaxItemId As Integer

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each item In Items
                item.Images = Function() LargeImages
            Next
            For Each dock In DockControls
                dock.Controls.Clear()
            Next
            For Each b In Bars.Where(Function(x) x.Visible).OrderByDescending(Function(x) x.DockRow)
                Dim side = If(b.DockStyle = BarDockStyle.Bottom, DockStyle.Bottom, If(b.DockStyle = BarDockStyle.Left, DockStyle.Left, If(b.DockStyle = BarDockStyle.Right, DockStyle.Right, DockStyle.Top)))
                Dim host = DockControls.FirstOrDefault(Function(d) d.Dock = side)
                If host Is Nothing Then Continue For
                Dim strip As New ToolStrip With {.Dock = side, .GripStyle = ToolStripGripStyle.Hidden, .Text = b.Text}
                For Each info In b.LinksPersistInfo
                    strip.Items.Add(info.Item.CreateLink())
                Next
                host.Controls.Add(strip)
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Class RibbonPageGroup
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public ReadOnly Property ItemLinks As New DXCollection(Of BarItem)
    End Class

    Public Class RibbonPage
        Public Property Name As String = ""
        Public Property Text As String = ""
        Public ReadOnly Property Groups As New DXCollection(Of RibbonPageGroup)
    End Class

    Public Class RibbonImageOptions
        Public Property Image As Image
    End Class

    Public Class RibbonSearchEditItem
        Public Property Alignment As BarItemLinkAlignment
        Public Property EditWidth As Integer
        Public Property Id As Integer
        Public ReadOnly Property ImageOptions As New BarItemImageOptions
    End Class

    Public Class RibbonQuickAccessToolbar
        Public Property ShowCustomizeItem As Boolean = True
    End Class

    ''' <summary>A ribbon drawn as a ToolStrip: for each page its title, then each group's items, groups set apart by separators.</summary>
    Public Class RibbonControl
        Inherits ToolStrip
        Implements ISupportInitialize
        Private _initializing As Boolean

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
            GripStyle = ToolStripGripStyle.Hidden
            LayoutStyle = ToolStripLayoutStyle.Flow
            Dock = DockStyle.Top
            AddHandler Pages.Changed, Sub() Rebuild()
        End Sub

        Public Shadows ReadOnly Property Items As New DXCollection(Of BarItem)
        Public ReadOnly Property Pages As New DXCollection(Of RibbonPage)
        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
        Public ReadOnly Property SearchEditItem As New RibbonSearchEditItem
        Public ReadOnly Property ApplicationButtonImageOptions As New RibbonImageOptions
        Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar
        Public Property LargeImages As Object
        Public Property MaxItemId As Integer

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Rebuild()
        End Sub

        ''' <summary>Lays the pages' items out again (groups filled after the page was added show after EndInit).</summary>
        Private Sub Rebuild()
            If _initializing Then Return
            MyBase.Items.Clear()
            For Each page In Pages
                MyBase.Items.Add(New ToolStripLabel(page.Text) With {.Font = New Font(Font, FontStyle.Bold)})
                For Each group In page.Groups
                    MyBase.Items.Add(New ToolStripSeparator)
                    For Each item In group.ItemLinks
                        item.Images = Function() LargeImages
                        MyBase.Items.Add(item.CreateLink())
                    Next
                Next
            Next
        End Sub
    End Class

    Public Class RibbonForm
        Inherits XtraEditors.XtraForm
    End Class
End Namespace

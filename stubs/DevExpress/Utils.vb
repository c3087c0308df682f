' Stand-in for DevExpress (DevExpress.Utils, DevExpress.Data, DevExpress.LookAndFeel): not served, written from the
' members the project's files use. Appearance settings are kept, not drawn.
Imports System.ComponentModel

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum VertAlignment
        [Default]
        Top
        Center
        Bottom
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum

    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum

    Public Enum GroupElementLocation
        [Default]
        BeforeText
        AfterText
    End Enum

    Public Enum Locations
        [Default]
        Left
        Top
        Right
        Bottom
    End Enum

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
    End Class

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseBackColor As Boolean
        Public Property UseTextOptions As Boolean
        Public Property UseImage As Boolean
    End Class

    ''' <summary>Appearance settings; kept for the caller, the stand-in draws nothing of its own.</summary>
    Public Class AppearanceObject
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property Image As Image
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions
    End Class

    Public Class StateAppearances
        Public ReadOnly Property Normal As New AppearanceObject
    End Class

    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
    End Class

    Public Class HyperlinkClickEventArgs
        Inherits EventArgs
        Public Property Link As String
    End Class

    Public Delegate Sub HyperlinkClickEventHandler(sender As Object, e As HyperlinkClickEventArgs)

#Region "ToolTips"
    Public MustInherit Class BaseToolTipItem
    End Class

    Public Class ToolTipItem
        Inherits BaseToolTipItem
        Public Property Text As String
        Public Property LeftIndent As Integer
    End Class

    Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    Public Class ToolTipSeparatorItem
        Inherits BaseToolTipItem
    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of BaseToolTipItem)

        ''' <summary>The tip as plain text, one line per item, for a Windows Forms tooltip.</summary>
        Public Overrides Function ToString() As String
            Return String.Join(Environment.NewLine, Items.OfType(Of ToolTipItem).Select(Function(i) i.Text))
        End Function
    End Class
#End Region

#Region "Images"
    ''' <summary>The serialized image list a designer resource holds.</summary>
    <Serializable>
    Public Class ImageCollectionStreamer
        Public ReadOnly Property Images As New List(Of Image)
    End Class

    Public Class ImageCollectionImages
        Implements IEnumerable
        Private ReadOnly _images As New List(Of Image)
        Private ReadOnly _keys As New List(Of String)

        Default Public ReadOnly Property Item(index As Integer) As Image
            Get
                Return _images(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _images.Count
            End Get
        End Property

        Friend Sub Insert(index As Integer, img As Image, key As String)
            _images.Insert(index, img)
            _keys.Insert(index, key)
        End Sub

        ''' <summary>Names image <paramref name="index"/>; a name set before its image arrives is ignored.</summary>
        Public Sub SetKeyName(index As Integer, name As String)
            If index >= 0 AndAlso index < _keys.Count Then _keys(index) = name
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _images.GetEnumerator()
        End Function
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ImageSize As Size = New Size(16, 16)
        Public ReadOnly Property Images As New ImageCollectionImages

        Public Property ImageStream As ImageCollectionStreamer
            Get
                Dim s As New ImageCollectionStreamer
                For Each img As Image In Images
                    s.Images.Add(img)
                Next
                Return s
            End Get
            Set(value As ImageCollectionStreamer)
                If value Is Nothing Then Return
                For Each img In value.Images
                    AddImage(img)
                Next
            End Set
        End Property

        Public Sub AddImage(image As Image)
            Images.Insert(Images.Count, image, "")
        End Sub

        Public Sub InsertImage(image As Image, name As String, resourceType As Type, index As Integer)
            Images.Insert(Math.Min(Math.Max(index, 0), Images.Count), image, name)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
#End Region

End Namespace

Namespace DevExpress.Utils.Behaviors
    Public Class BehaviorManager
        Inherits Component
        Implements ISupportInitialize

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Class UserLookAndFeel
        Public Property SkinName As String = ""
    End Class

    Public Class DefaultLookAndFeel
        Inherits Component

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
    End Class
End Namespace

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum

    Public Enum SummaryItemType
        Sum
        Min
        Max
        Count
        Average
        Custom
        None
    End Enum

    Public Enum UnboundColumnType
        Bound
        [Integer]
        [Decimal]
        [DateTime]
        [String]
        [Boolean]
        [Object]
    End Enum
End Namespace

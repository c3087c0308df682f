' Stand-in for DevExpress (DevExpress.XtraEditors.Repository and the shared list type): not served, written from the
' members the project's files use. A repository item holds an editor's settings; a grid cell or an editor shows them.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.Utils
    ''' <summary>The list behind the stand-in's collections: AddRange as the designers call it, and a Changed notice.</summary>
    Public Class DXCollection(Of T)
        Inherits ObjectModel.Collection(Of T)
        Public Event Changed As EventHandler

        Public Sub AddRange(items As IEnumerable(Of T))
            For Each i In items
                Add(i)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository

    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Private _readOnly As Boolean

        ''' <summary>The editor these settings belong to, when they are an editor's Properties.</summary>
        Friend Property Owner As IPropertiesOwner

        Public Property Name As String = ""
        Public Property AutoHeight As Boolean = True
        Public Property AllowFocused As Boolean = True
        Public ReadOnly Property Appearance As New AppearanceObject
        ''' <summary>Raised with the cell's editor as sender when a cell shown with this item is clicked.</summary>
        Public Event Click As EventHandler

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                Changed()
            End Set
        End Property

        Protected Sub Changed()
            If Owner IsNot Nothing Then Owner.ApplyProperties()
        End Sub

        Friend Sub RaiseClick(editor As Object, e As EventArgs)
            RaiseEvent Click(editor, e)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Changed()
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Private _maxLength As Integer
        Private _passwordChar As Char
        Private _casing As CharacterCasing

        Public ReadOnly Property Mask As New Mask.MaskProperties

        Public Property MaxLength As Integer
            Get
                Return _maxLength
            End Get
            Set(value As Integer)
                _maxLength = value
                Changed()
            End Set
        End Property

        Public Property PasswordChar As Char
            Get
                Return _passwordChar
            End Get
            Set(value As Char)
                _passwordChar = value
                Changed()
            End Set
        End Property

        Public Property CharacterCasing As CharacterCasing
            Get
                Return _casing
            End Get
            Set(value As CharacterCasing)
                _casing = value
                Changed()
            End Set
        End Property
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
        Public Property AllowHtmlDraw As DefaultBoolean
        Public Property WordWrap As Boolean = True
    End Class

    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemTextEdit
    End Class

    Public Class CheckEditImageOptions
        Public Property ImageChecked As Image
        Public Property ImageGrayed As Image
        Public Property ImageUnchecked As Image
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Private _caption As String = ""

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = value
                Changed()
            End Set
        End Property

        Public Property GlyphAlignment As HorzAlignment
        Public Property CheckStyle As CheckStyles
        Public Property PictureChecked As Image
        Public Property PictureGrayed As Image
        Public Property PictureUnchecked As Image
        Public ReadOnly Property ImageOptions As New CheckEditImageOptions
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Public Sub New()
            AddHandler Items.Changed, Sub() Changed()
        End Sub
        Public ReadOnly Property Items As New DXCollection(Of RadioGroupItem)
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Private _sizeMode As PictureSizeMode

        Public Property SizeMode As PictureSizeMode
            Get
                Return _sizeMode
            End Get
            Set(value As PictureSizeMode)
                _sizeMode = value
                Changed()
            End Set
        End Property

        Public Property PictureStoreMode As PictureStoreMode
        Public Property ShowMenu As Boolean = True
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Public Property ProgressViewStyle As ProgressViewStyle
        Public Property ShowTitle As Boolean
    End Class

    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItem
        Public ReadOnly Property Items As New DXCollection(Of ImageComboBoxItem)
        Public ReadOnly Property Buttons As New DXCollection(Of EditorButton)
        Public Property LargeImages As Object
        Public Property SmallImages As Object
        Public Property GlyphAlignment As HorzAlignment

        ''' <summary>The item whose value equals <paramref name="value"/>, or Nothing.</summary>
        Friend Function ItemFor(value As Object) As ImageComboBoxItem
            For Each i In Items
                If Equals(i.Value, value) OrElse (i.Value IsNot Nothing AndAlso value IsNot Nothing AndAlso i.Value.ToString() = value.ToString()) Then Return i
            Next
            Return Nothing
        End Function
    End Class

    Public Class RepositoryItemCollection
        Inherits DXCollection(Of RepositoryItem)

        ''' <summary>Adds a new item for the editor named <paramref name="editorName"/> ("MemoEdit", "HyperLinkEdit"...).</summary>
        Public Overloads Function Add(editorName As String) As RepositoryItem
            Dim t = GetType(RepositoryItem).Assembly.GetType("DevExpress.XtraEditors.Repository.RepositoryItem" & editorName, True)
            Dim item = CType(Activator.CreateInstance(t), RepositoryItem)
            Add(item)
            Return item
        End Function
    End Class
End Namespace

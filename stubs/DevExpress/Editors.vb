' Stand-in for DevExpress (DevExpress.XtraEditors): not served, written from the members the project's files use.
' Each editor is the nearest Windows Forms control; its Properties object pushes the settings the control has.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum LineLocation
        [Default]
        Left
        Top
        Right
        Bottom
        Center
    End Enum

#Region "Forms and containers"
    Public Class FormIconOptions
        Private ReadOnly _form As Form
        Friend Sub New(form As Form)
            _form = form
        End Sub
        Public Property Icon As Icon
            Get
                Return _form.Icon
            End Get
            Set(value As Icon)
                If value IsNot Nothing Then _form.Icon = value
            End Set
        End Property
    End Class

    Public Class XtraForm
        Inherits Form
        Private _iconOptions As FormIconOptions
        Public ReadOnly Property IconOptions As FormIconOptions
            Get
                If _iconOptions Is Nothing Then _iconOptions = New FormIconOptions(Me)
                Return _iconOptions
            End Get
        End Property
    End Class

    Public Class XtraUserControl
        Inherits UserControl
    End Class

    Public Class XtraScrollableControl
        Inherits Panel
        Public Sub New()
            AutoScroll = True
        End Sub
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
#End Region

#Region "Editors"
    ''' <summary>Where an editor's Properties send their settings.</summary>
    Public Interface IPropertiesOwner
        Sub ApplyProperties()
    End Interface

    Public Class TextEdit
        Inherits TextBox
        Implements IPropertiesOwner
        Public Sub New()
            Properties = New RepositoryItemTextEdit With {.Owner = Me}
        End Sub

        Public Event EditValueChanged As EventHandler

        Public ReadOnly Property Properties As RepositoryItemTextEdit

        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Property SuperTip As SuperToolTip

        <Bindable(True)>
        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing OrElse TypeOf value Is DBNull, "", value.ToString())
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub

        Public Overridable Sub ApplyProperties() Implements IPropertiesOwner.ApplyProperties
            [ReadOnly] = Properties.ReadOnly
            MaxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
            PasswordChar = Properties.PasswordChar
            CharacterCasing = Properties.CharacterCasing
        End Sub
    End Class

    Public Class MemoEdit
        Inherits TextEdit
        Public Sub New()
            Multiline = True
            ScrollBars = ScrollBars.Vertical
        End Sub
    End Class

    ''' <summary>A link editor: shows its value as a link; a click raises Click.</summary>
    Public Class HyperLinkEdit
        Inherits LinkLabel
        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing OrElse TypeOf value Is DBNull, "", value.ToString())
            End Set
        End Property
    End Class

    Public Class CheckEdit
        Inherits CheckBox
        Implements IPropertiesOwner
        Public Sub New()
            Properties = New RepositoryItemCheckEdit With {.Owner = Me}
        End Sub
        Public ReadOnly Property Properties As RepositoryItemCheckEdit
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Property SuperTip As SuperToolTip

        Public Property EditValue As Object
            Get
                Return Checked
            End Get
            Set(value As Object)
                Checked = value IsNot Nothing AndAlso Not TypeOf value Is DBNull AndAlso CBool(value)
            End Set
        End Property

        Public Sub ApplyProperties() Implements IPropertiesOwner.ApplyProperties
            Text = Properties.Caption
            AutoCheck = Not Properties.ReadOnly
        End Sub
    End Class

    Public Class RadioGroup
        Inherits Panel
        Implements IPropertiesOwner
        Private _selectedIndex As Integer = -1
        Private _loading As Boolean

        Public Sub New()
            Properties = New RepositoryItemRadioGroup With {.Owner = Me}
        End Sub
        Public ReadOnly Property Properties As RepositoryItemRadioGroup
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Event SelectedIndexChanged As EventHandler

        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value = _selectedIndex Then Return
                _selectedIndex = value
                _loading = True
                For i = 0 To Controls.Count - 1
                    CType(Controls(i), RadioButton).Checked = (i = value)
                Next
                _loading = False
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property


        ''' <summary>One radio button per item, laid out side by side.</summary>
        Public Sub ApplyProperties() Implements IPropertiesOwner.ApplyProperties
            Controls.Clear()
            Dim n = Math.Max(Properties.Items.Count, 1)
            For i = 0 To Properties.Items.Count - 1
                Dim index = i
                Dim rb As New RadioButton With {.Text = Properties.Items(i).Description, .Enabled = Properties.Items(i).Enabled,
                    .Checked = (i = _selectedIndex), .AutoCheck = Not Properties.ReadOnly,
                    .Location = New Point(3 + i * (Width - 6) \ n, 2), .Size = New Size((Width - 6) \ n, Math.Max(Height - 4, 17))}
                AddHandler rb.CheckedChanged, Sub(s, e)
                                                  If Not _loading AndAlso rb.Checked Then SelectedIndex = index
                                              End Sub
                Controls.Add(rb)
            Next
        End Sub

        Protected Overrides Sub OnResize(eventargs As EventArgs)
            MyBase.OnResize(eventargs)
            If Controls.Count > 0 Then ApplyProperties()
        End Sub
    End Class

    Public Class PictureEdit
        Inherits PictureBox
        Implements IPropertiesOwner
        Public Sub New()
            Properties = New RepositoryItemPictureEdit With {.Owner = Me}
        End Sub
        Public ReadOnly Property Properties As RepositoryItemPictureEdit
        Public Property MenuManager As Object
        Public Property StyleController As Object

        Public Property EditValue As Object
            Get
                Return Image
            End Get
            Set(value As Object)
                If TypeOf value Is Byte() Then
                    Image = Image.FromStream(New IO.MemoryStream(CType(value, Byte())))
                Else
                    Image = TryCast(value, Image)
                End If
            End Set
        End Property

        Public Sub ApplyProperties() Implements IPropertiesOwner.ApplyProperties
            SizeMode = If(Properties.SizeMode = PictureSizeMode.Stretch, PictureBoxSizeMode.StretchImage,
                       If(Properties.SizeMode = PictureSizeMode.Clip, PictureBoxSizeMode.Normal, PictureBoxSizeMode.Zoom))
        End Sub
    End Class

    Public Class LabelControl
        Inherits Label
        Public Sub New()
            AutoSize = True
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property AllowHtmlString As Boolean
        Public Property LineLocation As LineLocation
        Public Property LineStyle As Drawing2D.DashStyle
        Public Property LineVisible As Boolean
        Public Property StyleController As Object
        Public Event HyperlinkClick As HyperlinkClickEventHandler

        Public Shadows Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _autoSizeMode
            End Get
            Set(value As LabelAutoSizeMode)
                _autoSizeMode = value
                AutoSize = (value = LabelAutoSizeMode.Default OrElse value = LabelAutoSizeMode.Horizontal)
                FitHeight()
            End Set
        End Property
        Private _autoSizeMode As LabelAutoSizeMode

        ''' <summary>Vertical: the label keeps its width and grows or shrinks to the height of its wrapped text.</summary>
        Private Sub FitHeight()
            If _autoSizeMode = LabelAutoSizeMode.Vertical AndAlso Width > 0 Then
                Height = TextRenderer.MeasureText(Text, Font, New Size(Width, Integer.MaxValue), TextFormatFlags.WordBreak).Height
            End If
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            FitHeight()
        End Sub

        ''' <summary>With AllowHtmlString, an &lt;href=...&gt; tag in the text is a link; a click on the label follows the first one.</summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If Not AllowHtmlString Then Return
            Dim found = System.Text.RegularExpressions.Regex.Match(Text, "<href\s*=\s*""?([^"">]+)""?\s*>(.*?)</href>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If found.Success Then RaiseEvent HyperlinkClick(Me, New HyperlinkClickEventArgs With {.Link = found.Groups(1).Value})
        End Sub
    End Class

    Public Class SimpleButtonImageOptions
        Private ReadOnly _button As Button
        Friend Sub New(button As Button)
            _button = button
        End Sub
        Public Property Image As Image
            Get
                Return _button.Image
            End Get
            Set(value As Image)
                _button.Image = value
            End Set
        End Property
        Public Property ImageIndex As Integer = -1
        Public Property ImageList As Object
    End Class

    Public Class SimpleButton
        Inherits Button
        Public Sub New()
            ImageOptions = New SimpleButtonImageOptions(Me)
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub
        Public ReadOnly Property ImageOptions As SimpleButtonImageOptions
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property StyleController As Object
        Public Property SuperTip As SuperToolTip
    End Class

    Public Class ListBoxControl
        Inherits ListBox
        Implements ISupportInitialize
        Public Property StyleController As Object
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
#End Region

End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider
    Public Class DXErrorProvider
        Inherits ErrorProvider
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Mask
    Public Enum MaskType
        None
        RegEx
        Simple
        Numeric
        DateTime
    End Enum

    Public Class MaskProperties
        Public Property MaskType As MaskType
        Public Property EditMask As String = ""
        Public Property UseMaskAsDisplayFormat As Boolean

    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum PictureSizeMode
        Clip
        Stretch
        Zoom
        Squeeze
        StretchHorizontal
        StretchVertical
    End Enum

    Public Enum PictureStoreMode
        [Default]
        [Object]
        Image
        ByteArray
    End Enum

    Public Enum CheckStyles
        Standard
        UserDefined
        Style14
        Style16
    End Enum

    Public Enum ProgressViewStyle
        [Default]
        Solid
        Broken
    End Enum

    Public Enum ButtonPredefines
        Glyph
        Ellipsis
        Combo
        DropDown
    End Enum

    Public Class EditorButton
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
        Public Property Kind As ButtonPredefines
    End Class

    Public Class ImageComboBoxItem
        Public Sub New(description As String, value As Object, imageIndex As Integer)
            Me.Description = description
            Me.Value = value
            Me.ImageIndex = imageIndex
        End Sub
        Public Property Description As String
        Public Property Value As Object
        Public Property ImageIndex As Integer
    End Class

    Public Class RadioGroupItem
        Public Sub New(value As Object, description As String)
            Me.New(value, description, True)
        End Sub
        Public Sub New(value As Object, description As String, enabled As Boolean)
            Me.Value = value
            Me.Description = description
            Me.Enabled = enabled
        End Sub
        Public Property Value As Object
        Public Property Description As String
        Public Property Enabled As Boolean
    End Class
End Namespace

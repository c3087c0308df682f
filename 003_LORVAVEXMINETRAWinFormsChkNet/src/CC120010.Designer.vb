<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CC120010
    Inherits LORVAVEX.MINETRA.WinForms.MinetraGeneralXtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CC120010))
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.StaticIndicatorForm1 = New DevExpress.XtraBars.BarStaticItem()
        Me.Bar4 = New DevExpress.XtraBars.Bar()
        Me.btnSaveData = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.Bar1 = New DevExpress.XtraBars.Bar()
        Me.BarDockControl1 = New DevExpress.XtraBars.BarDockControl()
        Me.BarDockControl2 = New DevExpress.XtraBars.BarDockControl()
        Me.BarDockControl4 = New DevExpress.XtraBars.BarDockControl()
        Me.BarDockControl3 = New DevExpress.XtraBars.BarDockControl()
        Me.BarStaticItem1 = New DevExpress.XtraBars.BarStaticItem()
        Me.btnSearch = New DevExpress.XtraBars.BarLargeButtonItem()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.slkUserName = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.LayoutControlGroup4 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup5 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.slkField4 = New DevExpress.XtraEditors.TextEdit()
        Me.slkField7 = New DevExpress.XtraEditors.TextEdit()
        Me.slkField6 = New DevExpress.XtraEditors.TextEdit()
        Me.slkField5 = New DevExpress.XtraEditors.TextEdit()
        Me.slkField3 = New DevExpress.XtraEditors.TextEdit()
        Me.slkField2 = New DevExpress.XtraEditors.TextEdit()
        Me.slkField1 = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.gridControlProject = New DevExpress.XtraGrid.GridControl()
        Me.gridViewProject = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControlGroup6 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup8 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.EmptySpaceItem5 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem12 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem6 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slkUserName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.slkField4.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slkField7.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slkField6.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slkField5.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slkField3.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slkField2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.slkField1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.gridControlProject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridViewProject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Version = "5.2.2.6"
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar3, Me.Bar4, Me.Bar1})
        Me.BarManager1.DockControls.Add(Me.BarDockControl1)
        Me.BarManager1.DockControls.Add(Me.BarDockControl2)
        Me.BarManager1.DockControls.Add(Me.BarDockControl4)
        Me.BarManager1.DockControls.Add(Me.BarDockControl3)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarStaticItem1, Me.btnSearch, Me.StaticIndicatorForm1, Me.btnSaveData})
        Me.BarManager1.LargeImages = Me.ImageCollection1
        Me.BarManager1.MainMenu = Me.Bar3
        Me.BarManager1.MaxItemId = 6
        Me.BarManager1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemTextEdit1})
        '
        'Bar3
        '
        Me.Bar3.BarName = "Main menu"
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 0
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar3.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.StaticIndicatorForm1)})
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.MultiLine = True
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Main menu"
        '
        'StaticIndicatorForm1
        '
        Me.StaticIndicatorForm1.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.StaticIndicatorForm1.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.StaticIndicatorForm1.Caption = "Form"
        Me.StaticIndicatorForm1.Id = 2
        Me.StaticIndicatorForm1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StaticIndicatorForm1.ItemAppearance.Normal.Options.UseFont = True
        Me.StaticIndicatorForm1.Name = "StaticIndicatorForm1"
        Me.StaticIndicatorForm1.TextAlignment = System.Drawing.StringAlignment.Center
        Me.StaticIndicatorForm1.Width = 32
        '
        'Bar4
        '
        Me.Bar4.BarName = "Tools"
        Me.Bar4.DockCol = 0
        Me.Bar4.DockRow = 1
        Me.Bar4.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar4.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btnSaveData)})
        Me.Bar4.OptionsBar.AllowQuickCustomization = False
        Me.Bar4.OptionsBar.DrawDragBorder = False
        Me.Bar4.OptionsBar.UseWholeRow = True
        Me.Bar4.Text = "Tools"
        '
        'btnSaveData
        '
        Me.btnSaveData.Caption = "Aceptar"
        Me.btnSaveData.Id = 5
        Me.btnSaveData.LargeImageIndex = 2
        Me.btnSaveData.Name = "btnSaveData"
        '
        'Bar1
        '
        Me.Bar1.BarName = "Status bar"
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 2
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Status bar"
        Me.Bar1.Visible = False
        '
        'BarDockControl1
        '
        Me.BarDockControl1.CausesValidation = False
        Me.BarDockControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarDockControl1.Location = New System.Drawing.Point(0, 0)
        Me.BarDockControl1.Size = New System.Drawing.Size(774, 118)
        '
        'BarDockControl2
        '
        Me.BarDockControl2.CausesValidation = False
        Me.BarDockControl2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BarDockControl2.Location = New System.Drawing.Point(0, 544)
        Me.BarDockControl2.Size = New System.Drawing.Size(774, 0)
        '
        'BarDockControl4
        '
        Me.BarDockControl4.CausesValidation = False
        Me.BarDockControl4.Dock = System.Windows.Forms.DockStyle.Left
        Me.BarDockControl4.Location = New System.Drawing.Point(0, 118)
        Me.BarDockControl4.Size = New System.Drawing.Size(0, 426)
        '
        'BarDockControl3
        '
        Me.BarDockControl3.CausesValidation = False
        Me.BarDockControl3.Dock = System.Windows.Forms.DockStyle.Right
        Me.BarDockControl3.Location = New System.Drawing.Point(774, 118)
        Me.BarDockControl3.Size = New System.Drawing.Size(0, 426)
        '
        'BarStaticItem1
        '
        Me.BarStaticItem1.Caption = "Barra de Herramientas"
        Me.BarStaticItem1.Id = 0
        Me.BarStaticItem1.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarStaticItem1.ItemAppearance.Normal.Options.UseFont = True
        Me.BarStaticItem1.LargeImageIndex = 0
        Me.BarStaticItem1.Name = "BarStaticItem1"
        Me.BarStaticItem1.PaintStyle = DevExpress.XtraBars.BarItemPaintStyle.Caption
        Me.BarStaticItem1.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'btnSearch
        '
        Me.btnSearch.Caption = "Buscar"
        Me.btnSearch.Id = 1
        Me.btnSearch.LargeImageIndex = 0
        Me.btnSearch.Name = "btnSearch"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "icon_ok.ico")
        Me.ImageCollection1.Images.SetKeyName(1, "disk.ico")
        Me.ImageCollection1.Images.SetKeyName(2, "gear.ico")
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.MaxLength = 50
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Blue"
        '
        'slkUserName
        '
        Me.slkUserName.Location = New System.Drawing.Point(203, 59)
        Me.slkUserName.MenuManager = Me.BarManager1
        Me.slkUserName.Name = "slkUserName"
        Me.slkUserName.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.slkUserName.Properties.Mask.EditMask = "\d\d\d\d\d\d\d\d\d\d\d\d\d\d\d\d\d\d"
        Me.slkUserName.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.slkUserName.Properties.MaxLength = 19
        Me.slkUserName.Size = New System.Drawing.Size(288, 20)
        Me.slkUserName.StyleController = Me.LayoutControl2
        Me.slkUserName.TabIndex = 6
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.PictureEdit1)
        Me.LayoutControl2.Controls.Add(Me.slkUserName)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 118)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.Root = Me.LayoutControlGroup4
        Me.LayoutControl2.Size = New System.Drawing.Size(774, 104)
        Me.LayoutControl2.TabIndex = 11
        Me.LayoutControl2.Text = "LayoutControl1"
        '
        'PictureEdit1
        '
        Me.PictureEdit1.Location = New System.Drawing.Point(495, 43)
        Me.PictureEdit1.MenuManager = Me.BarManager1
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PictureEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.PictureEdit1.Size = New System.Drawing.Size(31, 37)
        Me.PictureEdit1.StyleController = Me.LayoutControl2
        Me.PictureEdit1.TabIndex = 7
        '
        'LayoutControlGroup4
        '
        Me.LayoutControlGroup4.CustomizationFormText = "LayoutControlGroup4"
        Me.LayoutControlGroup4.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup4.GroupBordersVisible = False
        Me.LayoutControlGroup4.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup5})
        Me.LayoutControlGroup4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup4.Name = "LayoutControlGroup4"
        Me.LayoutControlGroup4.Size = New System.Drawing.Size(774, 104)
        Me.LayoutControlGroup4.Text = "LayoutControlGroup4"
        Me.LayoutControlGroup4.TextVisible = False
        '
        'LayoutControlGroup5
        '
        Me.LayoutControlGroup5.CustomizationFormText = "Usuario"
        Me.LayoutControlGroup5.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem4, Me.LayoutControlItem8, Me.EmptySpaceItem3, Me.LayoutControlItem1})
        Me.LayoutControlGroup5.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup5.Name = "LayoutControlGroup5"
        Me.LayoutControlGroup5.Size = New System.Drawing.Size(754, 84)
        Me.LayoutControlGroup5.Text = "Usuario"
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(179, 41)
        Me.EmptySpaceItem4.Text = "EmptySpaceItem4"
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.slkUserName
        Me.LayoutControlItem8.CustomizationFormText = "Usuario:"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(179, 0)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(292, 41)
        Me.LayoutControlItem8.Text = "Usuario:"
        Me.LayoutControlItem8.TextLocation = DevExpress.Utils.Locations.Right
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(41, 13)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(506, 0)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(224, 41)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.PictureEdit1
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(471, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(35, 41)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        Me.LayoutControlItem1.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.slkField4)
        Me.LayoutControl1.Controls.Add(Me.slkField7)
        Me.LayoutControl1.Controls.Add(Me.slkField6)
        Me.LayoutControl1.Controls.Add(Me.slkField5)
        Me.LayoutControl1.Controls.Add(Me.slkField3)
        Me.LayoutControl1.Controls.Add(Me.slkField2)
        Me.LayoutControl1.Controls.Add(Me.slkField1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 357)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup2
        Me.LayoutControl1.Size = New System.Drawing.Size(774, 160)
        Me.LayoutControl1.TabIndex = 10
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'slkField4
        '
        Me.slkField4.Location = New System.Drawing.Point(603, 139)
        Me.slkField4.MenuManager = Me.BarManager1
        Me.slkField4.Name = "slkField4"
        Me.slkField4.Properties.ReadOnly = True
        Me.slkField4.Size = New System.Drawing.Size(94, 20)
        Me.slkField4.StyleController = Me.LayoutControl1
        Me.slkField4.TabIndex = 10
        '
        'slkField7
        '
        Me.slkField7.Location = New System.Drawing.Point(383, 139)
        Me.slkField7.MenuManager = Me.BarManager1
        Me.slkField7.Name = "slkField7"
        Me.slkField7.Properties.ReadOnly = True
        Me.slkField7.Size = New System.Drawing.Size(91, 20)
        Me.slkField7.StyleController = Me.LayoutControl1
        Me.slkField7.TabIndex = 9
        '
        'slkField6
        '
        Me.slkField6.Location = New System.Drawing.Point(172, 139)
        Me.slkField6.MenuManager = Me.BarManager1
        Me.slkField6.Name = "slkField6"
        Me.slkField6.Properties.ReadOnly = True
        Me.slkField6.Size = New System.Drawing.Size(82, 20)
        Me.slkField6.StyleController = Me.LayoutControl1
        Me.slkField6.TabIndex = 8
        '
        'slkField5
        '
        Me.slkField5.Location = New System.Drawing.Point(172, 115)
        Me.slkField5.MenuManager = Me.BarManager1
        Me.slkField5.Name = "slkField5"
        Me.slkField5.Properties.ReadOnly = True
        Me.slkField5.Size = New System.Drawing.Size(525, 20)
        Me.slkField5.StyleController = Me.LayoutControl1
        Me.slkField5.TabIndex = 7
        '
        'slkField3
        '
        Me.slkField3.Location = New System.Drawing.Point(172, 91)
        Me.slkField3.MenuManager = Me.BarManager1
        Me.slkField3.Name = "slkField3"
        Me.slkField3.Properties.ReadOnly = True
        Me.slkField3.Size = New System.Drawing.Size(525, 20)
        Me.slkField3.StyleController = Me.LayoutControl1
        Me.slkField3.TabIndex = 6
        '
        'slkField2
        '
        Me.slkField2.Location = New System.Drawing.Point(172, 67)
        Me.slkField2.MenuManager = Me.BarManager1
        Me.slkField2.Name = "slkField2"
        Me.slkField2.Properties.ReadOnly = True
        Me.slkField2.Size = New System.Drawing.Size(525, 20)
        Me.slkField2.StyleController = Me.LayoutControl1
        Me.slkField2.TabIndex = 5
        '
        'slkField1
        '
        Me.slkField1.Location = New System.Drawing.Point(172, 43)
        Me.slkField1.MenuManager = Me.BarManager1
        Me.slkField1.Name = "slkField1"
        Me.slkField1.Properties.ReadOnly = True
        Me.slkField1.Size = New System.Drawing.Size(525, 20)
        Me.slkField1.StyleController = Me.LayoutControl1
        Me.slkField1.TabIndex = 4
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup3})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(758, 183)
        Me.LayoutControlGroup2.Text = "LayoutControlGroup2"
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.CustomizationFormText = "Cuenta"
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem1, Me.LayoutControlItem2, Me.LayoutControlItem5, Me.LayoutControlItem9, Me.LayoutControlItem3, Me.LayoutControlItem6, Me.EmptySpaceItem2, Me.LayoutControlItem7, Me.LayoutControlItem4})
        Me.LayoutControlGroup3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(738, 163)
        Me.LayoutControlGroup3.Text = "Cuenta"
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(23, 120)
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.slkField1
        Me.LayoutControlItem2.CustomizationFormText = "Dirección:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(23, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(654, 24)
        Me.LayoutControlItem2.Text = "Dirección:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(122, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.slkField2
        Me.LayoutControlItem5.CustomizationFormText = "Ciudad:"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(23, 24)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(654, 24)
        Me.LayoutControlItem5.Text = "Ciudad:"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(122, 13)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.slkField3
        Me.LayoutControlItem9.CustomizationFormText = "Teléfono:"
        Me.LayoutControlItem9.Location = New System.Drawing.Point(23, 48)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(654, 24)
        Me.LayoutControlItem9.Text = "Teléfono:"
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(122, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.slkField5
        Me.LayoutControlItem3.CustomizationFormText = "Contacto:"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(23, 72)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(654, 24)
        Me.LayoutControlItem3.Text = "Contacto:"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(122, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.slkField6
        Me.LayoutControlItem6.CustomizationFormText = "Teléfono en la Oficina:"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(23, 96)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(211, 24)
        Me.LayoutControlItem6.Text = "Teléfono en la Oficina:"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(122, 13)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(677, 0)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(37, 120)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.slkField7
        Me.LayoutControlItem7.CustomizationFormText = "Celular:"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(234, 96)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(220, 24)
        Me.LayoutControlItem7.Text = "Celular:"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(122, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.slkField4
        Me.LayoutControlItem4.CustomizationFormText = "Fax:"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(454, 96)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(223, 24)
        Me.LayoutControlItem4.Text = "Fax:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(122, 13)
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Controls.Add(Me.gridControlProject)
        Me.LayoutControl3.Dock = System.Windows.Forms.DockStyle.Top
        Me.LayoutControl3.Location = New System.Drawing.Point(0, 222)
        Me.LayoutControl3.Name = "LayoutControl1"
        Me.LayoutControl3.Root = Me.LayoutControlGroup6
        Me.LayoutControl3.Size = New System.Drawing.Size(774, 135)
        Me.LayoutControl3.TabIndex = 12
        Me.LayoutControl3.Text = "LayoutControl1"
        '
        'gridControlProject
        '
        Me.gridControlProject.Location = New System.Drawing.Point(89, 43)
        Me.gridControlProject.MainView = Me.gridViewProject
        Me.gridControlProject.MenuManager = Me.BarManager1
        Me.gridControlProject.Name = "gridControlProject"
        Me.gridControlProject.Size = New System.Drawing.Size(589, 68)
        Me.gridControlProject.TabIndex = 4
        Me.gridControlProject.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gridViewProject})
        '
        'gridViewProject
        '
        Me.gridViewProject.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1})
        Me.gridViewProject.GridControl = Me.gridControlProject
        Me.gridViewProject.Name = "gridViewProject"
        Me.gridViewProject.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gridViewProject.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.gridViewProject.OptionsBehavior.Editable = False
        Me.gridViewProject.OptionsCustomization.AllowQuickHideColumns = False
        Me.gridViewProject.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gridViewProject.OptionsView.ShowGroupPanel = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Proyecto"
        Me.GridColumn1.FieldName = "ConfigurationName"
        Me.GridColumn1.Name = "clmGridField1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.AllowFocus = False
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.ToolTip = "Seleccione una proyecto"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'LayoutControlGroup6
        '
        Me.LayoutControlGroup6.CustomizationFormText = "LayoutControlGroup6"
        Me.LayoutControlGroup6.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup6.GroupBordersVisible = False
        Me.LayoutControlGroup6.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup8})
        Me.LayoutControlGroup6.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup6.Name = "LayoutControlGroup6"
        Me.LayoutControlGroup6.Size = New System.Drawing.Size(774, 135)
        Me.LayoutControlGroup6.Text = "LayoutControlGroup6"
        Me.LayoutControlGroup6.TextVisible = False
        '
        'LayoutControlGroup8
        '
        Me.LayoutControlGroup8.CustomizationFormText = "Seleccione un Proyecto"
        Me.LayoutControlGroup8.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem5, Me.LayoutControlItem12, Me.EmptySpaceItem6})
        Me.LayoutControlGroup8.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup8.Name = "LayoutControlGroup8"
        Me.LayoutControlGroup8.Size = New System.Drawing.Size(754, 115)
        Me.LayoutControlGroup8.Text = "Seleccione un Proyecto"
        '
        'EmptySpaceItem5
        '
        Me.EmptySpaceItem5.AllowHotTrack = False
        Me.EmptySpaceItem5.CustomizationFormText = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Location = New System.Drawing.Point(0, 0)
        Me.EmptySpaceItem5.Name = "EmptySpaceItem5"
        Me.EmptySpaceItem5.Size = New System.Drawing.Size(65, 72)
        Me.EmptySpaceItem5.Text = "EmptySpaceItem5"
        Me.EmptySpaceItem5.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem12
        '
        Me.LayoutControlItem12.Control = Me.gridControlProject
        Me.LayoutControlItem12.CustomizationFormText = "LayoutControlItem12"
        Me.LayoutControlItem12.Location = New System.Drawing.Point(65, 0)
        Me.LayoutControlItem12.Name = "LayoutControlItem12"
        Me.LayoutControlItem12.Size = New System.Drawing.Size(593, 72)
        Me.LayoutControlItem12.Text = "LayoutControlItem12"
        Me.LayoutControlItem12.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem12.TextToControlDistance = 0
        Me.LayoutControlItem12.TextVisible = False
        '
        'EmptySpaceItem6
        '
        Me.EmptySpaceItem6.AllowHotTrack = False
        Me.EmptySpaceItem6.CustomizationFormText = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Location = New System.Drawing.Point(658, 0)
        Me.EmptySpaceItem6.Name = "EmptySpaceItem6"
        Me.EmptySpaceItem6.Size = New System.Drawing.Size(72, 72)
        Me.EmptySpaceItem6.Text = "EmptySpaceItem6"
        Me.EmptySpaceItem6.TextSize = New System.Drawing.Size(0, 0)
        '
        'CC120010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.LayoutControl1)
        Me.Controls.Add(Me.LayoutControl3)
        Me.Controls.Add(Me.LayoutControl2)
        Me.Controls.Add(Me.BarDockControl4)
        Me.Controls.Add(Me.BarDockControl3)
        Me.Controls.Add(Me.BarDockControl2)
        Me.Controls.Add(Me.BarDockControl1)
        Me.Name = "CC120010"
        Me.Text = "Seleccionar Proyecto"
        Me.Controls.SetChildIndex(Me.BarDockControl1, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl2, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl3, 0)
        Me.Controls.SetChildIndex(Me.BarDockControl4, 0)
        Me.Controls.SetChildIndex(Me.LayoutControl2, 0)
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.LayoutControl3, 0)
        Me.Controls.SetChildIndex(Me.LayoutControl1, 0)
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slkUserName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.slkField4.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slkField7.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slkField6.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slkField5.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slkField3.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slkField2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.slkField1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.gridControlProject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridViewProject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents Bar3 As DevExpress.XtraBars.Bar
    Friend WithEvents StaticIndicatorForm1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents Bar4 As DevExpress.XtraBars.Bar
    Friend WithEvents Bar1 As DevExpress.XtraBars.Bar
    Friend WithEvents BarDockControl1 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl2 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl4 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarDockControl3 As DevExpress.XtraBars.BarDockControl
    Friend WithEvents BarStaticItem1 As DevExpress.XtraBars.BarStaticItem
    Friend WithEvents btnSearch As DevExpress.XtraBars.BarLargeButtonItem
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents RepositoryItemTextEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemTextEdit
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents slkUserName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup4 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlGroup5 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents slkField1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents slkField2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents slkField3 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem9 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents slkField4 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents slkField7 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents slkField6 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents slkField5 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlGroup3 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlItem8 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControl3 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup6 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents gridControlProject As DevExpress.XtraGrid.GridControl
    Friend WithEvents gridViewProject As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlGroup8 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem12 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem5 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem6 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents btnSaveData As DevExpress.XtraBars.BarLargeButtonItem

End Class

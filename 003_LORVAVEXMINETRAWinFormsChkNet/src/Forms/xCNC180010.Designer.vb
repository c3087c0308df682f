Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC180010
    Inherits eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC180010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip9 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem7 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem12 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ODConfigurar = New DevExpress.XtraBars.BarButtonItem()
        Me.ODVerConfiguracion = New DevExpress.XtraBars.BarButtonItem()
        Me.ODCrearNueva = New DevExpress.XtraBars.BarButtonItem()
        Me.ODRealizarBackup = New DevExpress.XtraBars.BarButtonItem()
        Me.ODEliminarDatabases = New DevExpress.XtraBars.BarButtonItem()
        Me.ODActualizarDB = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.DefaultLookAndFeel1 = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ODConfigurar, Me.ODVerConfiguracion, Me.ODCrearNueva, Me.ODRealizarBackup, Me.BarButtonItem4, Me.BarButtonItem3, Me.ODEliminarDatabases, Me.ODActualizarDB})
        Me.RibbonControl.LargeImages = Me.ImageCollection1
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage2})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(776, 132)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 132)
        Me.ClientPanel.Size = New System.Drawing.Size(776, 420)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "bd-64x64.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "bd.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Database_24x24.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Project_24x24.png")
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl1.Location = New System.Drawing.Point(0, 0)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(776, 420)
        Me.GridControl1.TabIndex = 0
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupPanelText = "Arrastre aquí el encabezado de la columna sobre la que desee agrupar"
        Me.GridView1.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "CodSuch", Me.GridColumn3, "#de proyectos = {0}")})
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn3, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Nombre del Proyecto"
        Me.GridColumn1.FieldName = "ConfigurationName"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.ToolTip = "Aquí se muestra el identificador numérico del proyecto y su nombre."
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Programa"
        Me.GridColumn2.FieldName = "Exe_Version"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.ToolTip = "Nombre del programa al que pertenece el proyecto."
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Código SUCH"
        Me.GridColumn3.FieldName = "ProjectKey"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "CodSuch", "#de proyectos = {0}")})
        Me.GridColumn3.ToolTip = "Código SUCH de la universidad a la que hace referencia el proyecto."
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Universidad"
        Me.GridColumn4.FieldName = "ClientId"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.ToolTip = "Nombre de la Universidad a la que pertenece el proyecto."
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Fecha de Creación"
        Me.GridColumn5.FieldName = "CreationDate"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.ToolTip = "Fecha en la que se creo el proyecto."
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Open_16x16.png")
        Me.ImageCollection1.Images.SetKeyName(1, "database_table_16.png")
        Me.ImageCollection1.Images.SetKeyName(2, "Add_32x32.png")
        Me.ImageCollection1.Images.SetKeyName(3, "Data-Add-icon_32.png")
        Me.ImageCollection1.Images.SetKeyName(4, "data-backup-icon_32.png")
        Me.ImageCollection1.Images.SetKeyName(5, "database-error-icon_32.png")
        Me.ImageCollection1.Images.SetKeyName(6, "synchronise-icon_32.png")
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup3})
        Me.RibbonPage2.Name = "RibbonPage2"
        Me.RibbonPage2.Text = "Herramientas"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ODConfigurar)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ODVerConfiguracion)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ODCrearNueva)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ODRealizarBackup)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ODEliminarDatabases)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ODActualizarDB)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones de Proyectos"
        '
        'ODConfigurar
        '
        Me.ODConfigurar.Caption = "Edición de Parámetros"
        Me.ODConfigurar.Id = 7
        Me.ODConfigurar.ImageOptions.LargeImageIndex = 1
        Me.ODConfigurar.Name = "ODConfigurar"
        ToolTipTitleItem1.Text = "Edición de Parámetros"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Realiza modificaciones a la información del proyecto seleccionado."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.ODConfigurar.SuperTip = SuperToolTip1
        '
        'ODVerConfiguracion
        '
        Me.ODVerConfiguracion.Caption = "Ver Configuración"
        Me.ODVerConfiguracion.Id = 8
        Me.ODVerConfiguracion.ImageOptions.LargeImageIndex = 3
        Me.ODVerConfiguracion.Name = "ODVerConfiguracion"
        ToolTipTitleItem4.Text = "Ver Configuración"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Visualiza el contenido de la configuración del proyecto Seleccionado."
        ToolTipTitleItem5.LeftIndent = 6
        ToolTipTitleItem5.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip3.Items.Add(ToolTipTitleItem4)
        SuperToolTip3.Items.Add(ToolTipItem2)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        Me.ODVerConfiguracion.SuperTip = SuperToolTip3
        '
        'ODCrearNueva
        '
        Me.ODCrearNueva.Caption = "Crear Nuevo"
        Me.ODCrearNueva.Id = 9
        Me.ODCrearNueva.ImageOptions.LargeImageIndex = 0
        Me.ODCrearNueva.Name = "ODCrearNueva"
        ToolTipTitleItem8.Text = "Crear Nuevo"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Crea un nuevo proyecto basado en la configuración del proyecto Seleccionado."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        SuperToolTip4.Items.Add(ToolTipItem3)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip4.Items.Add(ToolTipTitleItem6)
        Me.ODCrearNueva.SuperTip = SuperToolTip4
        '
        'ODRealizarBackup
        '
        Me.ODRealizarBackup.Caption = "Realizar Backup"
        Me.ODRealizarBackup.Id = 10
        Me.ODRealizarBackup.ImageOptions.LargeImageIndex = 2
        Me.ODRealizarBackup.Name = "ODRealizarBackup"
        ToolTipTitleItem3.Text = "Realizar Backup"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Permite realizar el backup del proyecto seleccionado."
        ToolTipTitleItem7.LeftIndent = 6
        ToolTipTitleItem7.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem4)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip2.Items.Add(ToolTipTitleItem7)
        Me.ODRealizarBackup.SuperTip = SuperToolTip2
        '
        'ODEliminarDatabases
        '
        Me.ODEliminarDatabases.Caption = "Eliminar Proyecto"
        Me.ODEliminarDatabases.Id = 13
        Me.ODEliminarDatabases.ImageOptions.LargeImageIndex = 6
        Me.ODEliminarDatabases.Name = "ODEliminarDatabases"
        ToolTipTitleItem14.Text = "Eliminar Proyecto"
        ToolTipItem10.LeftIndent = 6
        ToolTipItem10.Text = "Realiza la eliminación de del Proyecto en curso."
        ToolTipTitleItem9.LeftIndent = 6
        ToolTipTitleItem9.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip5.Items.Add(ToolTipTitleItem14)
        SuperToolTip5.Items.Add(ToolTipItem10)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        Me.ODEliminarDatabases.SuperTip = SuperToolTip5
        '
        'ODActualizarDB
        '
        Me.ODActualizarDB.Caption = "Actualizar Proyecto"
        Me.ODActualizarDB.Id = 14
        Me.ODActualizarDB.ImageOptions.LargeImageIndex = 6
        Me.ODActualizarDB.Name = "ODActualizarDB"
        ToolTipTitleItem15.Text = "Actualizar Proyecto"
        ToolTipItem11.LeftIndent = 6
        ToolTipItem11.Text = "Actualiza la instancia de las bases de datos del proyecto en curso."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip6.Items.Add(ToolTipTitleItem15)
        SuperToolTip6.Items.Add(ToolTipItem11)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem10)
        Me.ODActualizarDB.SuperTip = SuperToolTip6
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem3)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem4)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Acerca de"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "Acerca de"
        Me.BarButtonItem3.Id = 12
        Me.BarButtonItem3.ImageOptions.LargeImageIndex = 5
        Me.BarButtonItem3.Name = "BarButtonItem3"
        ToolTipTitleItem13.Text = "Acerca de"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Muestra información acerca del sistema y sus herramientas."
        ToolTipTitleItem11.LeftIndent = 6
        ToolTipTitleItem11.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip9.Items.Add(ToolTipTitleItem13)
        SuperToolTip9.Items.Add(ToolTipItem7)
        SuperToolTip9.Items.Add(ToolTipSeparatorItem7)
        SuperToolTip9.Items.Add(ToolTipTitleItem11)
        Me.BarButtonItem3.SuperTip = SuperToolTip9
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "Manuales"
        Me.BarButtonItem4.Id = 11
        Me.BarButtonItem4.ImageOptions.LargeImageIndex = 4
        Me.BarButtonItem4.Name = "BarButtonItem4"
        ToolTipTitleItem16.Text = "Manuales"
        ToolTipItem12.LeftIndent = 6
        ToolTipItem12.Text = "Muestra los manuales de usuario para el correcto uso del sistema ESTUDER."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Nota: Esta información debe ser registrada en PassDB"
        SuperToolTip7.Items.Add(ToolTipTitleItem16)
        SuperToolTip7.Items.Add(ToolTipItem12)
        SuperToolTip7.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip7.Items.Add(ToolTipTitleItem12)
        Me.BarButtonItem4.SuperTip = SuperToolTip7
        '
        'DefaultLookAndFeel1
        '
        Me.DefaultLookAndFeel1.LookAndFeel.SkinName = "Office 2010 Black"
        '
        'xCNC180010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(776, 579)
        Me.IconOptions.Icon = CType(resources.GetObject("xCNC180010.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xCNC180010"
        Me.Text = "Manejo de Proyectos"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents ODConfigurar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage2 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ODVerConfiguracion As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ODCrearNueva As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ODRealizarBackup As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents ODEliminarDatabases As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents DefaultLookAndFeel1 As DevExpress.LookAndFeel.DefaultLookAndFeel
    Friend WithEvents ODActualizarDB As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace

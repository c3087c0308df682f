Imports DevExpress.Utils

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC120011
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC120011))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.ValidateLicenseControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateLicenseXtraUserControl()
        Me.BannerLayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colProjectID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colProyectoID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colVigencia = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.BannerLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.colSelectLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GeneralImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BannerLayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BannerLayoutControl1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BannerLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.colSelectLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1})
        Me.RibbonControl.LargeImages = Me.GeneralImageCollection
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(599, 132)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.BannerLayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 132)
        Me.ClientPanel.Size = New System.Drawing.Size(599, 424)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "32x32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "32x32(1).png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "64x64.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "64x64(1).png")
        '
        'ValidateLicenseControl1
        '
        Me.ValidateLicenseControl1.ErrorMessage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.Resources.LabelStrings.MsgValidatingLicense
        Me.ValidateLicenseControl1.IsValid = False
        Me.ValidateLicenseControl1.LicenseInfo = Nothing
        Dim CLS_LicenseServiceProxy1 As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy()
        CLS_LicenseServiceProxy1.ActiveService = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService.wsCHK_NET
        Me.ValidateLicenseControl1.LicenseServiceProxy = CLS_LicenseServiceProxy1
        Me.ValidateLicenseControl1.Location = New System.Drawing.Point(24, 43)
        Me.ValidateLicenseControl1.Name = "ValidateLicenseControl1"
        Me.ValidateLicenseControl1.Size = New System.Drawing.Size(551, 64)
        Me.ValidateLicenseControl1.TabIndex = 0
        '
        'BannerLayoutControl1
        '
        Me.BannerLayoutControl1.Controls.Add(Me.GridControl1)
        Me.BannerLayoutControl1.Controls.Add(Me.ValidateLicenseControl1)
        Me.BannerLayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.BannerLayoutControl1.Name = "BannerLayoutControl1"
        Me.BannerLayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.BannerLayoutControl1.Root = Me.BannerLayoutControlGroup
        Me.BannerLayoutControl1.Size = New System.Drawing.Size(599, 424)
        Me.BannerLayoutControl1.TabIndex = 1
        Me.BannerLayoutControl1.Text = "BannerLayoutControl1"
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(24, 154)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(551, 246)
        Me.GridControl1.TabIndex = 2
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colProjectID, Me.GridColumn1, Me.colProyectoID, Me.colVigencia, Me.GridColumn2})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupPanelText = "Agrupar por:"
        Me.GridView1.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "SubProject", Me.colProyectoID, "Registros = {0}")})
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.GridView1.OptionsView.ShowFooter = True
        '
        'colProjectID
        '
        Me.colProjectID.Caption = "ProjectID"
        Me.colProjectID.FieldName = "Id"
        Me.colProjectID.Name = "colProjectID"
        Me.colProjectID.ToolTip = "Identificador de Proyecto"
        Me.colProjectID.Visible = True
        Me.colProjectID.VisibleIndex = 0
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Proyecto"
        Me.GridColumn1.FieldName = "ConfigurationName"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.ToolTip = "Proyecto Asociado"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        '
        'colProyectoID
        '
        Me.colProyectoID.Caption = "Subproyecto"
        Me.colProyectoID.FieldName = "ProjectKey"
        Me.colProyectoID.Name = "colProyectoID"
        Me.colProyectoID.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "SubProject", "Registros = {0}")})
        Me.colProyectoID.ToolTip = "Descripcion Subproyecto"
        Me.colProyectoID.Visible = True
        Me.colProyectoID.VisibleIndex = 2
        '
        'colVigencia
        '
        Me.colVigencia.Caption = "Vigencia"
        Me.colVigencia.FieldName = "Vigencia"
        Me.colVigencia.Name = "colVigencia"
        Me.colVigencia.ToolTip = "Vigencia"
        Me.colVigencia.Visible = True
        Me.colVigencia.VisibleIndex = 3
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Estado"
        Me.GridColumn2.FieldName = "ProyectoStateName"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.ToolTip = "Estado Proyecto"
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 4
        '
        'BannerLayoutControlGroup
        '
        Me.BannerLayoutControlGroup.CustomizationFormText = "Root"
        Me.BannerLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.BannerLayoutControlGroup.GroupBordersVisible = False
        Me.BannerLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup1, Me.LayoutControlGroup2})
        Me.BannerLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.BannerLayoutControlGroup.Name = "Root"
        Me.BannerLayoutControlGroup.Size = New System.Drawing.Size(599, 424)
        Me.BannerLayoutControlGroup.Text = "Root"
        Me.BannerLayoutControlGroup.TextVisible = False
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(579, 111)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ValidateLicenseControl1
        Me.LayoutControlItem1.CustomizationFormText = "colLayoutItem2"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "colLayoutItem2"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(555, 68)
        Me.LayoutControlItem1.Text = "colLayoutItem2"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.colSelectLayoutItem})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 111)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(579, 293)
        Me.LayoutControlGroup2.Text = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'colSelectLayoutItem
        '
        Me.colSelectLayoutItem.Control = Me.GridControl1
        Me.colSelectLayoutItem.CustomizationFormText = "colLayoutItem1"
        Me.colSelectLayoutItem.Location = New System.Drawing.Point(0, 0)
        Me.colSelectLayoutItem.Name = "colLayoutItem1"
        Me.colSelectLayoutItem.Size = New System.Drawing.Size(555, 250)
        Me.colSelectLayoutItem.Text = "colLayoutItem1"
        Me.colSelectLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.colSelectLayoutItem.TextToControlDistance = 0
        Me.colSelectLayoutItem.TextVisible = False
        '
        'GeneralImageCollection
        '
        Me.GeneralImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.GeneralImageCollection.ImageStream = CType(resources.GetObject("GeneralImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralImageCollection.Images.SetKeyName(0, "Proyecto.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Navegar"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Proyecto"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Seleccionar Proyecto"
        Me.BarButtonItem1.Id = 9
        Me.BarButtonItem1.LargeImageIndex = 0
        Me.BarButtonItem1.Name = "BarButtonItem1"
        ToolTipTitleItem1.Text = "Seleccionar Proyecto"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Permite Seleccionar un Proyecto"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Aneporte Contable"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItem1.SuperTip = SuperToolTip1
        '
        'xCNC120011
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(599, 579)
        Me.Name = "xCNC120011"
        Me.Text = "Seleccionar Proyecto"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BannerLayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BannerLayoutControl1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BannerLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.colSelectLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerLayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ValidateLicenseControl1 As Controls.ValidateLicenseXtraUserControl
    Friend WithEvents BannerLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colProjectID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colProyectoID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colVigencia As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSelectLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GeneralImageCollection As ImageCollection
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
End Class
End Namespace

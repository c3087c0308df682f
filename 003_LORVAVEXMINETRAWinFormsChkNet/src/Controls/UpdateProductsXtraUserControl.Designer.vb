Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateProductsXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateProductsXtraUserControl))
        Me.grvDetailLicenses = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.grccDocumento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccLicVersionInstalada = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccLicFechaInicio = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccLicFechaFin = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccSatellite = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccLicVersionRequired = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grcLicStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridControlProducts = New DevExpress.XtraGrid.GridControl()
        Me.gridViewProducts = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.grccSerialProject = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccRevision = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccSAPCode = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccEndDateLicense = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccProductStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.grccLicStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemButtonEditImageLargeDetail = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        Me.imgCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.RepositoryItemButtonEditImageLargeDetailLicense = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        CType(Me.grvDetailLicenses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlProducts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridViewProducts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemButtonEditImageLargeDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemButtonEditImageLargeDetailLicense, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grvDetailLicenses
        '
        Me.grvDetailLicenses.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.grccDocumento, Me.grccLicVersionInstalada, Me.grccLicFechaInicio, Me.grccLicFechaFin, Me.grccSatellite, Me.grccLicVersionRequired, Me.grcLicStatus})
        Me.grvDetailLicenses.GridControl = Me.GridControlProducts
        Me.grvDetailLicenses.Name = "grvDetailLicenses"
        Me.grvDetailLicenses.OptionsBehavior.AutoExpandAllGroups = True
        Me.grvDetailLicenses.OptionsView.ShowGroupPanel = False
        Me.grvDetailLicenses.OptionsView.ShowIndicator = False
        '
        'grccDocumento
        '
        Me.grccDocumento.Caption = "Código"
        Me.grccDocumento.FieldName = "SerialProject"
        Me.grccDocumento.Name = "grccDocumento"
        '
        'grccLicVersionInstalada
        '
        Me.grccLicVersionInstalada.Caption = "Version Install"
        Me.grccLicVersionInstalada.FieldName = "RevisionProject"
        Me.grccLicVersionInstalada.Name = "grccLicVersionInstalada"
        Me.grccLicVersionInstalada.Visible = True
        Me.grccLicVersionInstalada.VisibleIndex = 0
        Me.grccLicVersionInstalada.Width = 107
        '
        'grccLicFechaInicio
        '
        Me.grccLicFechaInicio.Caption = "Start date"
        Me.grccLicFechaInicio.FieldName = "StartDateLicense"
        Me.grccLicFechaInicio.Name = "grccLicFechaInicio"
        '
        'grccLicFechaFin
        '
        Me.grccLicFechaFin.Caption = "End date"
        Me.grccLicFechaFin.FieldName = "EndDateLicense"
        Me.grccLicFechaFin.Name = "grccLicFechaFin"
        Me.grccLicFechaFin.Visible = True
        Me.grccLicFechaFin.VisibleIndex = 1
        Me.grccLicFechaFin.Width = 60
        '
        'grccSatellite
        '
        Me.grccSatellite.Caption = "Start Date"
        Me.grccSatellite.FieldName = "SatelliteRevision"
        Me.grccSatellite.Name = "grccSatellite"
        Me.grccSatellite.Visible = True
        Me.grccSatellite.VisibleIndex = 2
        Me.grccSatellite.Width = 60
        '
        'grccLicVersionRequired
        '
        Me.grccLicVersionRequired.Caption = "Product State"
        Me.grccLicVersionRequired.FieldName = "StartDateProduct"
        Me.grccLicVersionRequired.Name = "grccLicVersionRequired"
        Me.grccLicVersionRequired.Visible = True
        Me.grccLicVersionRequired.VisibleIndex = 3
        Me.grccLicVersionRequired.Width = 125
        '
        'grcLicStatus
        '
        Me.grcLicStatus.Caption = "Status Product"
        Me.grcLicStatus.FieldName = "StateLicense"
        Me.grcLicStatus.Name = "grcLicStatus"
        Me.grcLicStatus.Visible = True
        Me.grcLicStatus.VisibleIndex = 4
        Me.grcLicStatus.Width = 130
        '
        'GridControlProducts
        '
        Me.GridControlProducts.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.grvDetailLicenses
        GridLevelNode1.RelationName = "LicenseDetails"
        Me.GridControlProducts.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControlProducts.Location = New System.Drawing.Point(0, 0)
        Me.GridControlProducts.MainView = Me.gridViewProducts
        Me.GridControlProducts.Name = "GridControlProducts"
        Me.GridControlProducts.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemButtonEditImageLargeDetail, Me.RepositoryItemButtonEditImageLargeDetailLicense})
        Me.GridControlProducts.ShowOnlyPredefinedDetails = True
        Me.GridControlProducts.Size = New System.Drawing.Size(472, 281)
        Me.GridControlProducts.TabIndex = 0
        Me.GridControlProducts.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gridViewProducts, Me.grvDetailLicenses})
        '
        'gridViewProducts
        '
        Me.gridViewProducts.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.grccSerialProject, Me.grccRevision, Me.grccSAPCode, Me.grccEndDateLicense, Me.grccProductStatus, Me.grccLicStatus})
        Me.gridViewProducts.GridControl = Me.GridControlProducts
        Me.gridViewProducts.GroupCount = 1
        Me.gridViewProducts.Name = "gridViewProducts"
        Me.gridViewProducts.OptionsBehavior.AutoExpandAllGroups = True
        Me.gridViewProducts.OptionsDetail.ShowDetailTabs = False
        Me.gridViewProducts.OptionsSelection.MultiSelect = True
        Me.gridViewProducts.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.gridViewProducts.OptionsView.ShowGroupPanel = False
        Me.gridViewProducts.OptionsView.ShowIndicator = False
        Me.gridViewProducts.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.grccSAPCode, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'grccSerialProject
        '
        Me.grccSerialProject.Caption = "Código"
        Me.grccSerialProject.FieldName = "SerialProject"
        Me.grccSerialProject.Name = "grccSerialProject"
        '
        'grccRevision
        '
        Me.grccRevision.Caption = "Version Install."
        Me.grccRevision.FieldName = "RevisionProject"
        Me.grccRevision.Name = "grccRevision"
        Me.grccRevision.Visible = True
        Me.grccRevision.VisibleIndex = 1
        Me.grccRevision.Width = 100
        '
        'grccSAPCode
        '
        Me.grccSAPCode.Caption = "Product Activate."
        Me.grccSAPCode.FieldName = "NameKeyProduct"
        Me.grccSAPCode.Name = "grccSAPCode"
        Me.grccSAPCode.Visible = True
        Me.grccSAPCode.VisibleIndex = 2
        '
        'grccEndDateLicense
        '
        Me.grccEndDateLicense.Caption = "Start Date"
        Me.grccEndDateLicense.FieldName = "StartDateProduct"
        Me.grccEndDateLicense.Name = "grccEndDateLicense"
        Me.grccEndDateLicense.Visible = True
        Me.grccEndDateLicense.VisibleIndex = 2
        Me.grccEndDateLicense.Width = 80
        '
        'grccProductStatus
        '
        Me.grccProductStatus.Caption = "Product State"
        Me.grccProductStatus.FieldName = "StateProduct"
        Me.grccProductStatus.Name = "grccProductStatus"
        Me.grccProductStatus.Visible = True
        Me.grccProductStatus.VisibleIndex = 3
        Me.grccProductStatus.Width = 110
        '
        'grccLicStatus
        '
        Me.grccLicStatus.Caption = "Status License"
        Me.grccLicStatus.FieldName = "FieldNameStateLicense"
        Me.grccLicStatus.Name = "grccLicStatus"
        Me.grccLicStatus.UnboundType = DevExpress.Data.UnboundColumnType.[Integer]
        Me.grccLicStatus.Visible = True
        Me.grccLicStatus.VisibleIndex = 4
        Me.grccLicStatus.Width = 105
        '
        'RepositoryItemButtonEditImageLargeDetail
        '
        Me.RepositoryItemButtonEditImageLargeDetail.AutoHeight = False
        Me.RepositoryItemButtonEditImageLargeDetail.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemButtonEditImageLargeDetail.GlyphAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.RepositoryItemButtonEditImageLargeDetail.Items.AddRange(New DevExpress.XtraEditors.Controls.ImageComboBoxItem() {New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 0, 0), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 1, 1), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 2, 2), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 3, 3), New DevExpress.XtraEditors.Controls.ImageComboBoxItem("", 4, 4)})
        Me.RepositoryItemButtonEditImageLargeDetail.LargeImages = Me.imgCollection
        Me.RepositoryItemButtonEditImageLargeDetail.Name = "RepositoryItemButtonEditImageLargeDetail"
        Me.RepositoryItemButtonEditImageLargeDetail.SmallImages = Me.imgCollection
        '
        'imgCollection
        '
        Me.imgCollection.ImageStream = CType(resources.GetObject("imgCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.imgCollection.Images.SetKeyName(0, "_Blank24x24.png")
        Me.imgCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.image_delete_24x24, "image_delete_24x24.png", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 1)
        Me.imgCollection.Images.SetKeyName(1, "image_delete_24x24.png")
        Me.imgCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.synchronize24, "synchronize24.png", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 2)
        Me.imgCollection.Images.SetKeyName(2, "synchronize24.png")
        Me.imgCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.fecha24, "fecha24.png", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 3)
        Me.imgCollection.Images.SetKeyName(3, "fecha24.png")
        Me.imgCollection.InsertImage(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.GrayLoading, "GrayLoading.png", GetType(Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources), 4)
        Me.imgCollection.Images.SetKeyName(4, "GrayLoading.png")
        '
        'RepositoryItemButtonEditImageLargeDetailLicense
        '
        Me.RepositoryItemButtonEditImageLargeDetailLicense.AutoHeight = False
        Me.RepositoryItemButtonEditImageLargeDetailLicense.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemButtonEditImageLargeDetailLicense.Name = "RepositoryItemButtonEditImageLargeDetailLicense"
        '
        'UpdateProductsXtraUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridControlProducts)
        Me.Name = "UpdateProductsXtraUserControl"
        Me.Size = New System.Drawing.Size(472, 281)
        CType(Me.grvDetailLicenses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlProducts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridViewProducts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemButtonEditImageLargeDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemButtonEditImageLargeDetailLicense, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GridControlProducts As DevExpress.XtraGrid.GridControl
    Friend WithEvents gridViewProducts As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents grccSerialProject As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grvDetailLicenses As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents grccDocumento As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccLicVersionInstalada As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccLicFechaInicio As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccLicFechaFin As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccSatellite As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccRevision As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccSAPCode As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccEndDateLicense As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccLicVersionRequired As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents grccProductStatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemButtonEditImageLargeDetail As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Private WithEvents imgCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents grcLicStatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemButtonEditImageLargeDetailLicense As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents grccLicStatus As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace

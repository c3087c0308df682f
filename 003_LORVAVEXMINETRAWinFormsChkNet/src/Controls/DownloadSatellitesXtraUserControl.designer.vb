Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DownloadSatellitesXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GridControl = New DevExpress.XtraGrid.GridControl()
        Me.LayoutView = New DevExpress.XtraGrid.Views.Layout.LayoutView()
        Me.LayoutViewColumn1 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewColumn2 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.NombreSatelite = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.LayoutViewColumn4 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewColumn6 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemCheckEdit8 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LayoutViewColumn8 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemHyperLinkEditRunLink = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LayoutViewColumn11 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemHyperLinkEditInstall = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LayoutViewColumn5 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemPictureEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.LayoutViewColumn13 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemHyperLinkEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LayoutViewColumn16 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewColumn7 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.DescargarSatelite = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LayoutViewColumn10 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewColumn18 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewColumn3 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewColumn9 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewColumn12 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewTemplateCard = New DevExpress.XtraGrid.Views.Layout.LayoutViewCard()
        Me.LayoutViewField_LayoutViewColumn1 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn2 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn4 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn8 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn13 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn6 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn11 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn16 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn18 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn7 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn3 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewField_LayoutViewColumn9 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutControlItem4 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutControlItem17 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutControlItem19 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        CType(Me.GridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombreSatelite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEditRunLink, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEditInstall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DescargarSatelite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewTemplateCard, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField_LayoutViewColumn9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridControl
        '
        Me.GridControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridControl.Location = New System.Drawing.Point(0, 0)
        Me.GridControl.MainView = Me.LayoutView
        Me.GridControl.Name = "GridControl1"
        Me.GridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit8, Me.RepositoryItemHyperLinkEditInstall, Me.RepositoryItemPictureEdit2, Me.NombreSatelite, Me.RepositoryItemHyperLinkEdit3, Me.RepositoryItemHyperLinkEditRunLink, Me.DescargarSatelite})
        Me.GridControl.Size = New System.Drawing.Size(685, 297)
        Me.GridControl.TabIndex = 1
        Me.GridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.LayoutView})
        '
        'LayoutView
        '
        Me.LayoutView.CardMinSize = New System.Drawing.Size(275, 193)
        Me.LayoutView.Columns.AddRange(New DevExpress.XtraGrid.Columns.LayoutViewColumn() {Me.LayoutViewColumn1, Me.LayoutViewColumn2, Me.LayoutViewColumn4, Me.LayoutViewColumn6, Me.LayoutViewColumn8, Me.LayoutViewColumn11, Me.LayoutViewColumn5, Me.LayoutViewColumn13, Me.LayoutViewColumn16, Me.LayoutViewColumn7, Me.LayoutViewColumn10, Me.LayoutViewColumn18, Me.LayoutViewColumn3, Me.LayoutViewColumn9, Me.LayoutViewColumn12})
        Me.LayoutView.GridControl = Me.GridControl
        Me.LayoutView.HiddenItems.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem4, Me.LayoutControlItem17, Me.LayoutControlItem19})
        Me.LayoutView.Name = "LayoutView"
        Me.LayoutView.OptionsCustomization.AllowFilter = False
        Me.LayoutView.OptionsCustomization.AllowSort = False
        Me.LayoutView.OptionsItemText.AlignMode = DevExpress.XtraGrid.Views.Layout.FieldTextAlignMode.AutoSize
        Me.LayoutView.OptionsMultiRecordMode.MaxCardColumns = 4
        Me.LayoutView.OptionsMultiRecordMode.MaxCardRows = 3
        Me.LayoutView.OptionsMultiRecordMode.MultiRowScrollBarOrientation = DevExpress.XtraGrid.Views.Layout.ScrollBarOrientation.Horizontal
        Me.LayoutView.OptionsView.AnimationType = DevExpress.XtraGrid.Views.Base.GridAnimationType.AnimateAllContent
        Me.LayoutView.OptionsView.ShowCardCaption = False
        Me.LayoutView.OptionsView.ShowHeaderPanel = False
        Me.LayoutView.OptionsView.ViewMode = DevExpress.XtraGrid.Views.Layout.LayoutViewMode.MultiRow
        Me.LayoutView.TemplateCard = Me.LayoutViewTemplateCard
        '
        'LayoutViewColumn1
        '
        Me.LayoutViewColumn1.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.25!)
        Me.LayoutViewColumn1.AppearanceCell.Options.UseFont = True
        Me.LayoutViewColumn1.Caption = "Sistema"
        Me.LayoutViewColumn1.FieldName = "Satelite"
        Me.LayoutViewColumn1.LayoutViewField = Me.LayoutViewField_LayoutViewColumn1
        Me.LayoutViewColumn1.Name = "LayoutViewColumn1"
        Me.LayoutViewColumn1.OptionsColumn.AllowEdit = False
        Me.LayoutViewColumn1.OptionsColumn.AllowFocus = False
        Me.LayoutViewColumn1.OptionsColumn.ReadOnly = True
        '
        'LayoutViewColumn2
        '
        Me.LayoutViewColumn2.Caption = "Estado"
        Me.LayoutViewColumn2.ColumnEdit = Me.NombreSatelite
        Me.LayoutViewColumn2.FieldName = "Estado"
        Me.LayoutViewColumn2.LayoutViewField = Me.LayoutViewField_LayoutViewColumn2
        Me.LayoutViewColumn2.Name = "LayoutViewColumn2"
        Me.LayoutViewColumn2.OptionsColumn.AllowEdit = False
        Me.LayoutViewColumn2.OptionsColumn.AllowFocus = False
        Me.LayoutViewColumn2.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutViewColumn2.OptionsColumn.AllowMove = False
        Me.LayoutViewColumn2.OptionsColumn.AllowShowHide = False
        Me.LayoutViewColumn2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutViewColumn2.OptionsColumn.ReadOnly = True
        Me.LayoutViewColumn2.OptionsColumn.ShowInCustomizationForm = False
        Me.LayoutViewColumn2.OptionsField.SortFilterButtonShowMode = DevExpress.XtraGrid.Views.Layout.SortFilterButtonShowMode.[Nothing]
        Me.LayoutViewColumn2.OptionsFilter.AllowAutoFilter = False
        Me.LayoutViewColumn2.OptionsFilter.AllowFilter = False
        '
        'NombreSatelite
        '
        Me.NombreSatelite.AllowFocused = False
        Me.NombreSatelite.Name = "NombreSatelite"
        '
        'LayoutViewColumn4
        '
        Me.LayoutViewColumn4.Caption = "Descripcion"
        Me.LayoutViewColumn4.FieldName = "Descripcion"
        Me.LayoutViewColumn4.LayoutViewField = Me.LayoutControlItem4
        Me.LayoutViewColumn4.Name = "LayoutViewColumn4"
        Me.LayoutViewColumn4.OptionsColumn.ReadOnly = True
        '
        'LayoutViewColumn6
        '
        Me.LayoutViewColumn6.Caption = "Descargado"
        Me.LayoutViewColumn6.ColumnEdit = Me.RepositoryItemCheckEdit8
        Me.LayoutViewColumn6.FieldName = "Download"
        Me.LayoutViewColumn6.LayoutViewField = Me.LayoutViewField_LayoutViewColumn4
        Me.LayoutViewColumn6.Name = "LayoutViewColumn6"
        Me.LayoutViewColumn6.OptionsColumn.ReadOnly = True
        '
        'RepositoryItemCheckEdit8
        '
        Me.RepositoryItemCheckEdit8.AllowFocused = False
        Me.RepositoryItemCheckEdit8.AutoHeight = False
        Me.RepositoryItemCheckEdit8.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit8.ImageOptions.ImageChecked = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.yes_16
        Me.RepositoryItemCheckEdit8.ImageOptions.ImageGrayed = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.no_16
        Me.RepositoryItemCheckEdit8.ImageOptions.ImageUnchecked = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.no_16
        Me.RepositoryItemCheckEdit8.Name = "RepositoryItemCheckEdit8"
        Me.RepositoryItemCheckEdit8.ReadOnly = True
        '
        'LayoutViewColumn8
        '
        Me.LayoutViewColumn8.Caption = "Serial key"
        Me.LayoutViewColumn8.ColumnEdit = Me.RepositoryItemHyperLinkEditRunLink
        Me.LayoutViewColumn8.FieldName = "SerialKey"
        Me.LayoutViewColumn8.LayoutViewField = Me.LayoutViewField_LayoutViewColumn11
        Me.LayoutViewColumn8.Name = "LayoutViewColumn8"
        Me.LayoutViewColumn8.OptionsColumn.ReadOnly = True
        Me.LayoutViewColumn8.UnboundExpression = "'Ver serial key'"
        Me.LayoutViewColumn8.UnboundType = DevExpress.Data.UnboundColumnType.[String]
        '
        'RepositoryItemHyperLinkEditRunLink
        '
        Me.RepositoryItemHyperLinkEditRunLink.AutoHeight = False
        Me.RepositoryItemHyperLinkEditRunLink.Name = "RepositoryItemHyperLinkEditRunLink"
        '
        'LayoutViewColumn11
        '
        Me.LayoutViewColumn11.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LayoutViewColumn11.AppearanceCell.Options.UseFont = True
        Me.LayoutViewColumn11.Caption = "Correr"
        Me.LayoutViewColumn11.ColumnEdit = Me.RepositoryItemHyperLinkEditInstall
        Me.LayoutViewColumn11.FieldName = "RunLink"
        Me.LayoutViewColumn11.LayoutViewField = Me.LayoutViewField_LayoutViewColumn8
        Me.LayoutViewColumn11.Name = "LayoutViewColumn11"
        Me.LayoutViewColumn11.OptionsColumn.ReadOnly = True
        Me.LayoutViewColumn11.UnboundExpression = "'Correr aplicación'"
        Me.LayoutViewColumn11.UnboundType = DevExpress.Data.UnboundColumnType.[String]
        '
        'RepositoryItemHyperLinkEditInstall
        '
        Me.RepositoryItemHyperLinkEditInstall.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.RepositoryItemHyperLinkEditInstall.Appearance.Options.UseFont = True
        Me.RepositoryItemHyperLinkEditInstall.AutoHeight = False
        Me.RepositoryItemHyperLinkEditInstall.Name = "RepositoryItemHyperLinkEditInstall"
        '
        'LayoutViewColumn5
        '
        Me.LayoutViewColumn5.Caption = "Imagen"
        Me.LayoutViewColumn5.ColumnEdit = Me.RepositoryItemPictureEdit2
        Me.LayoutViewColumn5.FieldName = "Imagen"
        Me.LayoutViewColumn5.LayoutViewField = Me.LayoutViewField_LayoutViewColumn13
        Me.LayoutViewColumn5.Name = "LayoutViewColumn5"
        Me.LayoutViewColumn5.OptionsColumn.AllowEdit = False
        Me.LayoutViewColumn5.OptionsColumn.AllowFocus = False
        Me.LayoutViewColumn5.OptionsColumn.AllowMove = False
        Me.LayoutViewColumn5.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutViewColumn5.OptionsColumn.ReadOnly = True
        '
        'RepositoryItemPictureEdit2
        '
        Me.RepositoryItemPictureEdit2.AllowFocused = False
        Me.RepositoryItemPictureEdit2.Name = "RepositoryItemPictureEdit2"
        Me.RepositoryItemPictureEdit2.ReadOnly = True
        Me.RepositoryItemPictureEdit2.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Squeeze
        '
        'LayoutViewColumn13
        '
        Me.LayoutViewColumn13.Caption = "Instalar"
        Me.LayoutViewColumn13.ColumnEdit = Me.RepositoryItemHyperLinkEdit3
        Me.LayoutViewColumn13.FieldName = "InstalarSateliteLink"
        Me.LayoutViewColumn13.LayoutViewField = Me.LayoutControlItem19
        Me.LayoutViewColumn13.Name = "LayoutViewColumn13"
        Me.LayoutViewColumn13.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutViewColumn13.OptionsColumn.AllowMove = False
        Me.LayoutViewColumn13.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutViewColumn13.OptionsColumn.ReadOnly = True
        Me.LayoutViewColumn13.OptionsFilter.AllowAutoFilter = False
        Me.LayoutViewColumn13.OptionsFilter.AllowFilter = False
        '
        'RepositoryItemHyperLinkEdit3
        '
        Me.RepositoryItemHyperLinkEdit3.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit3.Name = "RepositoryItemHyperLinkEdit3"
        '
        'LayoutViewColumn16
        '
        Me.LayoutViewColumn16.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutViewColumn16.AppearanceCell.Options.UseFont = True
        Me.LayoutViewColumn16.AppearanceCell.Options.UseTextOptions = True
        Me.LayoutViewColumn16.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LayoutViewColumn16.Caption = "Datos Serial"
        Me.LayoutViewColumn16.FieldName = "DatosSerial"
        Me.LayoutViewColumn16.LayoutViewField = Me.LayoutViewField_LayoutViewColumn6
        Me.LayoutViewColumn16.Name = "LayoutViewColumn16"
        Me.LayoutViewColumn16.OptionsColumn.AllowEdit = False
        Me.LayoutViewColumn16.OptionsColumn.AllowFocus = False
        Me.LayoutViewColumn16.OptionsColumn.AllowMove = False
        Me.LayoutViewColumn16.OptionsColumn.ReadOnly = True
        Me.LayoutViewColumn16.OptionsFilter.AllowAutoFilter = False
        Me.LayoutViewColumn16.OptionsFilter.AllowFilter = False
        '
        'LayoutViewColumn7
        '
        Me.LayoutViewColumn7.Caption = "Abrir Archivo"
        Me.LayoutViewColumn7.ColumnEdit = Me.DescargarSatelite
        Me.LayoutViewColumn7.FieldName = "ManualLink"
        Me.LayoutViewColumn7.LayoutViewField = Me.LayoutViewField_LayoutViewColumn16
        Me.LayoutViewColumn7.Name = "LayoutViewColumn7"
        Me.LayoutViewColumn7.OptionsColumn.AllowMove = False
        Me.LayoutViewColumn7.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LayoutViewColumn7.OptionsColumn.ReadOnly = True
        Me.LayoutViewColumn7.OptionsFilter.AllowAutoFilter = False
        Me.LayoutViewColumn7.OptionsFilter.AllowFilter = False
        Me.LayoutViewColumn7.UnboundExpression = "'Correr aplicación'"
        Me.LayoutViewColumn7.UnboundType = DevExpress.Data.UnboundColumnType.[String]
        '
        'DescargarSatelite
        '
        Me.DescargarSatelite.AutoHeight = False
        Me.DescargarSatelite.Name = "DescargarSatelite"
        '
        'LayoutViewColumn10
        '
        Me.LayoutViewColumn10.Caption = "Licencia"
        Me.LayoutViewColumn10.FieldName = "Licencia"
        Me.LayoutViewColumn10.LayoutViewField = Me.LayoutViewField_LayoutViewColumn18
        Me.LayoutViewColumn10.Name = "LayoutViewColumn10"
        Me.LayoutViewColumn10.OptionsColumn.AllowEdit = False
        Me.LayoutViewColumn10.OptionsColumn.AllowFocus = False
        Me.LayoutViewColumn10.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutViewColumn10.OptionsColumn.ReadOnly = True
        Me.LayoutViewColumn10.OptionsFilter.AllowAutoFilter = False
        Me.LayoutViewColumn10.OptionsFilter.AllowFilter = False
        '
        'LayoutViewColumn18
        '
        Me.LayoutViewColumn18.Caption = "Actualizar"
        Me.LayoutViewColumn18.FieldName = "Actualizar"
        Me.LayoutViewColumn18.LayoutViewField = Me.LayoutControlItem17
        Me.LayoutViewColumn18.Name = "LayoutViewColumn18"
        Me.LayoutViewColumn18.OptionsColumn.ReadOnly = True
        '
        'LayoutViewColumn3
        '
        Me.LayoutViewColumn3.Caption = "Ver Satelite"
        Me.LayoutViewColumn3.CustomizationCaption = "Ver Satelite"
        Me.LayoutViewColumn3.FieldName = "VerSatelite"
        Me.LayoutViewColumn3.LayoutViewField = Me.LayoutViewField_LayoutViewColumn7
        Me.LayoutViewColumn3.Name = "LayoutViewColumn3"
        Me.LayoutViewColumn3.OptionsColumn.AllowEdit = False
        Me.LayoutViewColumn3.OptionsColumn.ReadOnly = True
        '
        'LayoutViewColumn9
        '
        Me.LayoutViewColumn9.Caption = "VersionIni"
        Me.LayoutViewColumn9.FieldName = "VersionIni"
        Me.LayoutViewColumn9.LayoutViewField = Me.LayoutViewField_LayoutViewColumn3
        Me.LayoutViewColumn9.Name = "LayoutViewColumn9"
        Me.LayoutViewColumn9.OptionsColumn.AllowEdit = False
        Me.LayoutViewColumn9.OptionsColumn.ReadOnly = True
        '
        'LayoutViewColumn12
        '
        Me.LayoutViewColumn12.Caption = "Versión"
        Me.LayoutViewColumn12.FieldName = "Version"
        Me.LayoutViewColumn12.LayoutViewField = Me.LayoutViewField_LayoutViewColumn9
        Me.LayoutViewColumn12.Name = "LayoutViewColumn12"
        '
        'LayoutViewTemplateCard
        '
        Me.LayoutViewTemplateCard.CustomizationFormText = "TemplateCard"
        Me.LayoutViewTemplateCard.GroupBordersVisible = False
        Me.LayoutViewTemplateCard.HeaderButtonsLocation = DevExpress.Utils.GroupElementLocation.AfterText
        Me.LayoutViewTemplateCard.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutViewField_LayoutViewColumn1, Me.LayoutViewField_LayoutViewColumn2, Me.LayoutViewField_LayoutViewColumn4, Me.LayoutViewField_LayoutViewColumn8, Me.LayoutViewField_LayoutViewColumn13, Me.LayoutViewField_LayoutViewColumn6, Me.LayoutViewField_LayoutViewColumn11, Me.LayoutViewField_LayoutViewColumn16, Me.LayoutViewField_LayoutViewColumn18, Me.LayoutViewField_LayoutViewColumn7, Me.LayoutViewField_LayoutViewColumn3, Me.LayoutViewField_LayoutViewColumn9})
        Me.LayoutViewTemplateCard.Name = "LayoutViewTemplateCard"
        Me.LayoutViewTemplateCard.OptionsItemText.TextToControlDistance = 5
        Me.LayoutViewTemplateCard.Text = "TemplateCard"
        '
        'LayoutViewField_LayoutViewColumn1
        '
        Me.LayoutViewField_LayoutViewColumn1.EditorPreferredWidth = 156
        Me.LayoutViewField_LayoutViewColumn1.Location = New System.Drawing.Point(95, 0)
        Me.LayoutViewField_LayoutViewColumn1.Name = "LayoutViewField_LayoutViewColumn1"
        Me.LayoutViewField_LayoutViewColumn1.Size = New System.Drawing.Size(160, 24)
        Me.LayoutViewField_LayoutViewColumn1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn1.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn2
        '
        Me.LayoutViewField_LayoutViewColumn2.EditorPreferredWidth = 156
        Me.LayoutViewField_LayoutViewColumn2.Location = New System.Drawing.Point(95, 24)
        Me.LayoutViewField_LayoutViewColumn2.Name = "LayoutViewField_LayoutViewColumn2"
        Me.LayoutViewField_LayoutViewColumn2.Size = New System.Drawing.Size(160, 29)
        Me.LayoutViewField_LayoutViewColumn2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn2.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn4
        '
        Me.LayoutViewField_LayoutViewColumn4.EditorPreferredWidth = 27
        Me.LayoutViewField_LayoutViewColumn4.Location = New System.Drawing.Point(0, 53)
        Me.LayoutViewField_LayoutViewColumn4.Name = "LayoutViewField_LayoutViewColumn4"
        Me.LayoutViewField_LayoutViewColumn4.Size = New System.Drawing.Size(95, 24)
        Me.LayoutViewField_LayoutViewColumn4.TextSize = New System.Drawing.Size(59, 13)
        '
        'LayoutViewField_LayoutViewColumn8
        '
        Me.LayoutViewField_LayoutViewColumn8.EditorPreferredWidth = 99
        Me.LayoutViewField_LayoutViewColumn8.Location = New System.Drawing.Point(95, 53)
        Me.LayoutViewField_LayoutViewColumn8.Name = "LayoutViewField_LayoutViewColumn8"
        Me.LayoutViewField_LayoutViewColumn8.Size = New System.Drawing.Size(103, 24)
        Me.LayoutViewField_LayoutViewColumn8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn8.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn13
        '
        Me.LayoutViewField_LayoutViewColumn13.EditorPreferredWidth = 91
        Me.LayoutViewField_LayoutViewColumn13.Location = New System.Drawing.Point(0, 0)
        Me.LayoutViewField_LayoutViewColumn13.Name = "LayoutViewField_LayoutViewColumn13"
        Me.LayoutViewField_LayoutViewColumn13.Size = New System.Drawing.Size(95, 53)
        Me.LayoutViewField_LayoutViewColumn13.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn13.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn6
        '
        Me.LayoutViewField_LayoutViewColumn6.EditorPreferredWidth = 194
        Me.LayoutViewField_LayoutViewColumn6.Location = New System.Drawing.Point(0, 77)
        Me.LayoutViewField_LayoutViewColumn6.Name = "LayoutViewField_LayoutViewColumn6"
        Me.LayoutViewField_LayoutViewColumn6.Size = New System.Drawing.Size(198, 24)
        Me.LayoutViewField_LayoutViewColumn6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn6.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn11
        '
        Me.LayoutViewField_LayoutViewColumn11.EditorPreferredWidth = 53
        Me.LayoutViewField_LayoutViewColumn11.Location = New System.Drawing.Point(198, 77)
        Me.LayoutViewField_LayoutViewColumn11.Name = "LayoutViewField_LayoutViewColumn11"
        Me.LayoutViewField_LayoutViewColumn11.Size = New System.Drawing.Size(57, 24)
        Me.LayoutViewField_LayoutViewColumn11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn11.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn16
        '
        Me.LayoutViewField_LayoutViewColumn16.EditorPreferredWidth = 53
        Me.LayoutViewField_LayoutViewColumn16.Location = New System.Drawing.Point(198, 53)
        Me.LayoutViewField_LayoutViewColumn16.Name = "LayoutViewField_LayoutViewColumn16"
        Me.LayoutViewField_LayoutViewColumn16.Size = New System.Drawing.Size(57, 24)
        Me.LayoutViewField_LayoutViewColumn16.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn16.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn18
        '
        Me.LayoutViewField_LayoutViewColumn18.EditorPreferredWidth = 251
        Me.LayoutViewField_LayoutViewColumn18.Location = New System.Drawing.Point(0, 101)
        Me.LayoutViewField_LayoutViewColumn18.Name = "LayoutViewField_LayoutViewColumn18"
        Me.LayoutViewField_LayoutViewColumn18.Size = New System.Drawing.Size(255, 24)
        Me.LayoutViewField_LayoutViewColumn18.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutViewField_LayoutViewColumn18.TextVisible = False
        '
        'LayoutViewField_LayoutViewColumn7
        '
        Me.LayoutViewField_LayoutViewColumn7.EditorPreferredWidth = 50
        Me.LayoutViewField_LayoutViewColumn7.Location = New System.Drawing.Point(0, 125)
        Me.LayoutViewField_LayoutViewColumn7.Name = "LayoutViewField_LayoutViewColumn7"
        Me.LayoutViewField_LayoutViewColumn7.Size = New System.Drawing.Size(131, 24)
        Me.LayoutViewField_LayoutViewColumn7.TextSize = New System.Drawing.Size(72, 13)
        '
        'LayoutViewField_LayoutViewColumn3
        '
        Me.LayoutViewField_LayoutViewColumn3.EditorPreferredWidth = 44
        Me.LayoutViewField_LayoutViewColumn3.Location = New System.Drawing.Point(131, 125)
        Me.LayoutViewField_LayoutViewColumn3.Name = "LayoutViewField_LayoutViewColumn3"
        Me.LayoutViewField_LayoutViewColumn3.Size = New System.Drawing.Size(124, 24)
        Me.LayoutViewField_LayoutViewColumn3.TextSize = New System.Drawing.Size(71, 13)
        '
        'LayoutViewField_LayoutViewColumn9
        '
        Me.LayoutViewField_LayoutViewColumn9.EditorPreferredWidth = 164
        Me.LayoutViewField_LayoutViewColumn9.Location = New System.Drawing.Point(0, 149)
        Me.LayoutViewField_LayoutViewColumn9.Name = "LayoutViewField_LayoutViewColumn9"
        Me.LayoutViewField_LayoutViewColumn9.Size = New System.Drawing.Size(255, 24)
        Me.LayoutViewField_LayoutViewColumn9.TextSize = New System.Drawing.Size(82, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.EditorPreferredWidth = 10
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(259, 165)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(107, 20)
        '
        'LayoutControlItem17
        '
        Me.LayoutControlItem17.EditorPreferredWidth = 10
        Me.LayoutControlItem17.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem17.Name = "LayoutControlItem17"
        Me.LayoutControlItem17.Size = New System.Drawing.Size(259, 165)
        Me.LayoutControlItem17.TextSize = New System.Drawing.Size(107, 20)
        '
        'LayoutControlItem19
        '
        Me.LayoutControlItem19.EditorPreferredWidth = 20
        Me.LayoutControlItem19.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem19.Name = "LayoutControlItem19"
        Me.LayoutControlItem19.Size = New System.Drawing.Size(259, 165)
        Me.LayoutControlItem19.TextSize = New System.Drawing.Size(106, 13)
        '
        'DownloadSatellitesXtraUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GridControl)
        Me.Name = "DownloadSatellitesXtraUserControl"
        Me.Size = New System.Drawing.Size(685, 297)
        CType(Me.GridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombreSatelite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEditRunLink, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEditInstall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DescargarSatelite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewTemplateCard, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField_LayoutViewColumn9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem19, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents LayoutView As DevExpress.XtraGrid.Views.Layout.LayoutView
    Friend WithEvents LayoutViewColumn1 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn2 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn4 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn6 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemCheckEdit8 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents LayoutViewColumn11 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemHyperLinkEditInstall As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LayoutViewColumn5 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemPictureEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents NombreSatelite As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents LayoutViewColumn13 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemHyperLinkEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LayoutViewColumn16 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn8 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemHyperLinkEditRunLink As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LayoutViewColumn7 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents DescargarSatelite As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LayoutViewColumn10 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn18 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn3 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn9 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewColumn12 As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LayoutViewField_LayoutViewColumn1 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn2 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn4 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn11 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn8 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn13 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutControlItem19 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn6 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn16 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn18 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutControlItem17 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn7 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn3 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewField_LayoutViewColumn9 As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LayoutViewTemplateCard As DevExpress.XtraGrid.Views.Layout.LayoutViewCard
End Class
End Namespace

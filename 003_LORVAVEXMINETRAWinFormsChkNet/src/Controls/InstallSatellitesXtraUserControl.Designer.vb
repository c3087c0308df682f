Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InstallSatellitesXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'XtraUserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GCContent = New DevExpress.XtraGrid.GridControl()
        Me.LdContent = New DevExpress.XtraGrid.Views.Layout.LayoutView()
        Me.LcProgramCode = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LvfProgramCode = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcName = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.LvfName = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcFileName = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LvfFileName = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcInstalled = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemMemoEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LvfInstalled = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcManage = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemMemoEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LvfManage = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcVersion = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemMemoEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LvfVersion = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcIcon = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemMemoEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.LvfIcon = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcUrl = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemMemoEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LvfUrl = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcSerialKey = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LvfSerialKey = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcUninstall = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.RepositoryItemMemoEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.LvfUninstall = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LcLastUpdate = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LvfLastUpdate = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LvtMain = New DevExpress.XtraGrid.Views.Layout.LayoutViewCard()
        CType(Me.GCContent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LdContent, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfProgramCode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfFileName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfInstalled, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfManage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfUrl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfSerialKey, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfUninstall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvfLastUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LvtMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GCContent
        '
        Me.GCContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GCContent.Location = New System.Drawing.Point(0, 0)
        Me.GCContent.MainView = Me.LdContent
        Me.GCContent.Name = "GCContent"
        Me.GCContent.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemMemoEdit4, Me.RepositoryItemMemoEdit2, Me.RepositoryItemMemoEdit3, Me.RepositoryItemMemoEdit1, Me.RepositoryItemMemoEdit5, Me.RepositoryItemMemoEdit6, Me.RepositoryItemMemoEdit7})
        Me.GCContent.Size = New System.Drawing.Size(685, 297)
        Me.GCContent.TabIndex = 1
        Me.GCContent.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.LdContent})
        '
        'LdContent
        '
        Me.LdContent.CardMinSize = New System.Drawing.Size(256, 132)
        Me.LdContent.Columns.AddRange(New DevExpress.XtraGrid.Columns.LayoutViewColumn() {Me.LcProgramCode, Me.LcName, Me.LcFileName, Me.LcInstalled, Me.LcManage, Me.LcVersion, Me.LcIcon, Me.LcUrl, Me.LcSerialKey, Me.LcUninstall, Me.LcLastUpdate})
        Me.LdContent.GridControl = Me.GCContent
        Me.LdContent.HiddenItems.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LvfFileName})
        Me.LdContent.Name = "LdContent"
        Me.LdContent.OptionsCustomization.AllowFilter = False
        Me.LdContent.OptionsCustomization.AllowSort = False
        Me.LdContent.OptionsItemText.AlignMode = DevExpress.XtraGrid.Views.Layout.FieldTextAlignMode.AutoSize
        Me.LdContent.OptionsMultiRecordMode.MaxCardColumns = 4
        Me.LdContent.OptionsMultiRecordMode.MaxCardRows = 3
        Me.LdContent.OptionsMultiRecordMode.MultiRowScrollBarOrientation = DevExpress.XtraGrid.Views.Layout.ScrollBarOrientation.Horizontal
        Me.LdContent.OptionsView.AnimationType = DevExpress.XtraGrid.Views.Base.GridAnimationType.AnimateAllContent
        Me.LdContent.OptionsView.ShowCardCaption = False
        Me.LdContent.OptionsView.ShowHeaderPanel = False
        Me.LdContent.OptionsView.ViewMode = DevExpress.XtraGrid.Views.Layout.LayoutViewMode.MultiRow
        Me.LdContent.TemplateCard = Me.LvtMain
        '
        'LcProgramCode
        '
        Me.LcProgramCode.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LcProgramCode.AppearanceCell.Options.UseFont = True
        Me.LcProgramCode.Caption = "Program Code"
        Me.LcProgramCode.FieldName = "ProgramCode"
        Me.LcProgramCode.LayoutViewField = Me.LvfProgramCode
        Me.LcProgramCode.Name = "LcProgramCode"
        Me.LcProgramCode.OptionsColumn.AllowEdit = False
        Me.LcProgramCode.OptionsColumn.AllowFocus = False
        '
        'LvfProgramCode
        '
        Me.LvfProgramCode.EditorPreferredWidth = 144
        Me.LvfProgramCode.Location = New System.Drawing.Point(88, 0)
        Me.LvfProgramCode.Name = "LvfProgramCode"
        Me.LvfProgramCode.Size = New System.Drawing.Size(148, 20)
        Me.LvfProgramCode.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfProgramCode.TextToControlDistance = 0
        Me.LvfProgramCode.TextVisible = False
        '
        'LcName
        '
        Me.LcName.Caption = "Name"
        Me.LcName.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.LcName.FieldName = "Name"
        Me.LcName.LayoutViewField = Me.LvfName
        Me.LcName.Name = "LcName"
        Me.LcName.OptionsColumn.AllowEdit = False
        Me.LcName.OptionsColumn.AllowFocus = False
        Me.LcName.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[False]
        Me.LcName.OptionsColumn.AllowMove = False
        Me.LcName.OptionsColumn.AllowShowHide = False
        Me.LcName.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LcName.OptionsColumn.ShowInCustomizationForm = False
        Me.LcName.OptionsField.SortFilterButtonShowMode = DevExpress.XtraGrid.Views.Layout.SortFilterButtonShowMode.MenuOnly
        Me.LcName.OptionsFilter.AllowAutoFilter = False
        Me.LcName.OptionsFilter.AllowFilter = False
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
        '
        'LvfName
        '
        Me.LvfName.EditorPreferredWidth = 144
        Me.LvfName.Location = New System.Drawing.Point(88, 20)
        Me.LvfName.Name = "LvfName"
        Me.LvfName.Size = New System.Drawing.Size(148, 22)
        Me.LvfName.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfName.TextToControlDistance = 0
        Me.LvfName.TextVisible = False
        '
        'LcFileName
        '
        Me.LcFileName.Caption = "File Name"
        Me.LcFileName.FieldName = "FileName"
        Me.LcFileName.LayoutViewField = Me.LvfFileName
        Me.LcFileName.Name = "LcFileName"
        '
        'LvfFileName
        '
        Me.LvfFileName.EditorPreferredWidth = 10
        Me.LvfFileName.Location = New System.Drawing.Point(0, 0)
        Me.LvfFileName.Name = "LvfFileName"
        Me.LvfFileName.Size = New System.Drawing.Size(236, 122)
        Me.LvfFileName.TextSize = New System.Drawing.Size(107, 20)
        Me.LvfFileName.TextToControlDistance = 5
        '
        'LcInstalled
        '
        Me.LcInstalled.Caption = "Status"
        Me.LcInstalled.ColumnEdit = Me.RepositoryItemMemoEdit4
        Me.LcInstalled.FieldName = "Installed"
        Me.LcInstalled.LayoutViewField = Me.LvfInstalled
        Me.LcInstalled.Name = "LcInstalled"
        '
        'RepositoryItemMemoEdit4
        '
        Me.RepositoryItemMemoEdit4.AutoHeight = False
        Me.RepositoryItemMemoEdit4.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemMemoEdit4.Name = "RepositoryItemMemoEdit4"
        Me.RepositoryItemMemoEdit4.PictureChecked = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Images.INSTALLED
        Me.RepositoryItemMemoEdit4.PictureGrayed = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Images.UNINSTALLED
        Me.RepositoryItemMemoEdit4.PictureUnchecked = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Images.UNINSTALLED
        '
        'LvfInstalled
        '
        Me.LvfInstalled.EditorPreferredWidth = 20
        Me.LvfInstalled.Location = New System.Drawing.Point(0, 42)
        Me.LvfInstalled.Name = "LvfInstalled"
        Me.LvfInstalled.Size = New System.Drawing.Size(88, 20)
        Me.LvfInstalled.TextSize = New System.Drawing.Size(59, 13)
        Me.LvfInstalled.TextToControlDistance = 5
        '
        'LcManage
        '
        Me.LcManage.Caption = "Manage"
        Me.LcManage.ColumnEdit = Me.RepositoryItemMemoEdit6
        Me.LcManage.FieldName = "LcManage"
        Me.LcManage.LayoutViewField = Me.LvfManage
        Me.LcManage.Name = "LcManage"
        Me.LcManage.UnboundExpression = "True"
        Me.LcManage.UnboundType = DevExpress.Data.UnboundColumnType.String
        '
        'RepositoryItemMemoEdit6
        '
        Me.RepositoryItemMemoEdit6.AutoHeight = False
        Me.RepositoryItemMemoEdit6.Name = "RepositoryItemMemoEdit6"
        '
        'LvfManage
        '
        Me.LvfManage.EditorPreferredWidth = 60
        Me.LvfManage.Location = New System.Drawing.Point(172, 62)
        Me.LvfManage.Name = "LvfManage"
        Me.LvfManage.Size = New System.Drawing.Size(64, 20)
        Me.LvfManage.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfManage.TextToControlDistance = 0
        Me.LvfManage.TextVisible = False
        '
        'LcVersion
        '
        Me.LcVersion.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LcVersion.AppearanceCell.Options.UseFont = True
        Me.LcVersion.Caption = "Version"
        Me.LcVersion.ColumnEdit = Me.RepositoryItemMemoEdit2
        Me.LcVersion.FieldName = "LcVersion"
        Me.LcVersion.LayoutViewField = Me.LvfVersion
        Me.LcVersion.Name = "LcVersion"
        Me.LcVersion.UnboundExpression = "True"
        Me.LcVersion.UnboundType = DevExpress.Data.UnboundColumnType.String
        '
        'RepositoryItemMemoEdit2
        '
        Me.RepositoryItemMemoEdit2.Appearance.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.RepositoryItemMemoEdit2.Appearance.Options.UseFont = True
        Me.RepositoryItemMemoEdit2.AutoHeight = False
        Me.RepositoryItemMemoEdit2.Name = "RepositoryItemMemoEdit2"
        '
        'LvfVersion
        '
        Me.LvfVersion.EditorPreferredWidth = 81
        Me.LvfVersion.Location = New System.Drawing.Point(88, 42)
        Me.LvfVersion.Name = "LvfVersion"
        Me.LvfVersion.Size = New System.Drawing.Size(85, 20)
        Me.LvfVersion.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfVersion.TextToControlDistance = 0
        Me.LvfVersion.TextVisible = False
        '
        'LcIcon
        '
        Me.LcIcon.Caption = "Icon"
        Me.LcIcon.ColumnEdit = Me.RepositoryItemMemoEdit3
        Me.LcIcon.FieldName = "Icon"
        Me.LcIcon.LayoutViewField = Me.LvfIcon
        Me.LcIcon.Name = "LcIcon"
        Me.LcIcon.OptionsColumn.AllowEdit = False
        Me.LcIcon.OptionsColumn.AllowFocus = False
        Me.LcIcon.OptionsColumn.AllowMove = False
        Me.LcIcon.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LcIcon.OptionsColumn.ReadOnly = True
        '
        'RepositoryItemMemoEdit3
        '
        Me.RepositoryItemMemoEdit3.Name = "RepositoryItemMemoEdit3"
        '
        'LvfIcon
        '
        Me.LvfIcon.EditorPreferredWidth = 84
        Me.LvfIcon.Location = New System.Drawing.Point(0, 0)
        Me.LvfIcon.Name = "LvfIcon"
        Me.LvfIcon.Size = New System.Drawing.Size(88, 42)
        Me.LvfIcon.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfIcon.TextToControlDistance = 0
        Me.LvfIcon.TextVisible = False
        '
        'LcUrl
        '
        Me.LcUrl.Caption = "Url"
        Me.LcUrl.ColumnEdit = Me.RepositoryItemMemoEdit5
        Me.LcUrl.FieldName = "Url"
        Me.LcUrl.LayoutViewField = Me.LvfUrl
        Me.LcUrl.Name = "LcUrl"
        Me.LcUrl.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[False]
        Me.LcUrl.OptionsColumn.AllowMove = False
        Me.LcUrl.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LcUrl.OptionsFilter.AllowAutoFilter = False
        Me.LcUrl.OptionsFilter.AllowFilter = False
        '
        'RepositoryItemMemoEdit5
        '
        Me.RepositoryItemMemoEdit5.AutoHeight = False
        Me.RepositoryItemMemoEdit5.Name = "RepositoryItemMemoEdit5"
        '
        'LvfUrl
        '
        Me.LvfUrl.EditorPreferredWidth = 121
        Me.LvfUrl.Location = New System.Drawing.Point(0, 102)
        Me.LvfUrl.Name = "LvfUrl"
        Me.LvfUrl.Size = New System.Drawing.Size(236, 20)
        Me.LvfUrl.TextSize = New System.Drawing.Size(106, 13)
        Me.LvfUrl.TextToControlDistance = 5
        '
        'LcSerialKey
        '
        Me.LcSerialKey.AppearanceCell.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LcSerialKey.AppearanceCell.Options.UseFont = True
        Me.LcSerialKey.AppearanceCell.Options.UseTextOptions = True
        Me.LcSerialKey.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.LcSerialKey.Caption = "Serial Key"
        Me.LcSerialKey.FieldName = "SerialKey"
        Me.LcSerialKey.LayoutViewField = Me.LvfSerialKey
        Me.LcSerialKey.Name = "LcSerialKey"
        Me.LcSerialKey.OptionsColumn.AllowEdit = False
        Me.LcSerialKey.OptionsColumn.AllowFocus = False
        Me.LcSerialKey.OptionsColumn.AllowMove = False
        Me.LcSerialKey.OptionsColumn.ReadOnly = True
        Me.LcSerialKey.OptionsFilter.AllowAutoFilter = False
        Me.LcSerialKey.OptionsFilter.AllowFilter = False
        '
        'LvfSerialKey
        '
        Me.LvfSerialKey.EditorPreferredWidth = 168
        Me.LvfSerialKey.Location = New System.Drawing.Point(0, 62)
        Me.LvfSerialKey.Name = "LvfSerialKey"
        Me.LvfSerialKey.Size = New System.Drawing.Size(172, 20)
        Me.LvfSerialKey.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfSerialKey.TextToControlDistance = 0
        Me.LvfSerialKey.TextVisible = False
        '
        'LcUninstall
        '
        Me.LcUninstall.Caption = "Uninstall"
        Me.LcUninstall.ColumnEdit = Me.RepositoryItemMemoEdit7
        Me.LcUninstall.FieldName = "Uninstall"
        Me.LcUninstall.LayoutViewField = Me.LvfUninstall
        Me.LcUninstall.Name = "LcUninstall"
        Me.LcUninstall.OptionsColumn.AllowMove = False
        Me.LcUninstall.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.LcUninstall.OptionsFilter.AllowAutoFilter = False
        Me.LcUninstall.OptionsFilter.AllowFilter = False
        Me.LcUninstall.UnboundExpression = "True"
        Me.LcUninstall.UnboundType = DevExpress.Data.UnboundColumnType.String
        '
        'RepositoryItemMemoEdit7
        '
        Me.RepositoryItemMemoEdit7.AutoHeight = False
        Me.RepositoryItemMemoEdit7.Name = "RepositoryItemMemoEdit7"
        '
        'LvfUninstall
        '
        Me.LvfUninstall.EditorPreferredWidth = 59
        Me.LvfUninstall.Location = New System.Drawing.Point(173, 42)
        Me.LvfUninstall.Name = "LvfUninstall"
        Me.LvfUninstall.Size = New System.Drawing.Size(63, 20)
        Me.LvfUninstall.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfUninstall.TextToControlDistance = 0
        Me.LvfUninstall.TextVisible = False
        '
        'LcLastUpdate
        '
        Me.LcLastUpdate.Caption = "Last Update"
        Me.LcLastUpdate.FieldName = "LastUpdate"
        Me.LcLastUpdate.LayoutViewField = Me.LvfLastUpdate
        Me.LcLastUpdate.Name = "LcLastUpdate"
        Me.LcLastUpdate.OptionsColumn.AllowEdit = False
        Me.LcLastUpdate.OptionsColumn.AllowFocus = False
        Me.LcLastUpdate.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.LcLastUpdate.OptionsColumn.ReadOnly = True
        Me.LcLastUpdate.OptionsFilter.AllowAutoFilter = False
        Me.LcLastUpdate.OptionsFilter.AllowFilter = False
        '
        'LvfLastUpdate
        '
        Me.LvfLastUpdate.EditorPreferredWidth = 232
        Me.LvfLastUpdate.Location = New System.Drawing.Point(0, 82)
        Me.LvfLastUpdate.Name = "LvfLastUpdate"
        Me.LvfLastUpdate.Size = New System.Drawing.Size(236, 20)
        Me.LvfLastUpdate.TextSize = New System.Drawing.Size(0, 0)
        Me.LvfLastUpdate.TextToControlDistance = 0
        Me.LvfLastUpdate.TextVisible = False
        '
        'LvtMain
        '
        Me.LvtMain.CustomizationFormText = "TemplateCard"
        Me.LvtMain.ExpandButtonLocation = DevExpress.Utils.GroupElementLocation.AfterText
        Me.LvtMain.GroupBordersVisible = False
        Me.LvtMain.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LvfProgramCode, Me.LvfName, Me.LvfInstalled, Me.LvfVersion, Me.LvfIcon, Me.LvfUrl, Me.LvfSerialKey, Me.LvfManage, Me.LvfUninstall, Me.LvfLastUpdate})
        Me.LvtMain.Name = "LvtMain"
        Me.LvtMain.OptionsItemText.TextToControlDistance = 5
        Me.LvtMain.Text = "TemplateCard"
        '
        'InstallSatellitesXtraUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GCContent)
        Me.Name = "InstallSatellitesXtraUserControl"
        Me.Size = New System.Drawing.Size(685, 297)
        CType(Me.GCContent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LdContent, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfProgramCode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfFileName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfInstalled, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfManage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfUrl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfSerialKey, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfUninstall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvfLastUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LvtMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GCContent As DevExpress.XtraGrid.GridControl
    Friend WithEvents LdContent As DevExpress.XtraGrid.Views.Layout.LayoutView
    Friend WithEvents LcProgramCode As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LcName As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LcFileName As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LcInstalled As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemMemoEdit4 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents LcVersion As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemMemoEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LcIcon As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemMemoEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents RepositoryItemMemoEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents LcUrl As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemMemoEdit5 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LcSerialKey As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LcManage As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemMemoEdit6 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LcUninstall As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents RepositoryItemMemoEdit7 As DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit
    Friend WithEvents LcLastUpdate As DevExpress.XtraGrid.Columns.LayoutViewColumn
    Friend WithEvents LvfProgramCode As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfName As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfFileName As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfInstalled As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfManage As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfVersion As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfIcon As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfUrl As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfSerialKey As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfUninstall As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvfLastUpdate As DevExpress.XtraGrid.Views.Layout.LayoutViewField
    Friend WithEvents LvtMain As DevExpress.XtraGrid.Views.Layout.LayoutViewCard

End Class
End Namespace

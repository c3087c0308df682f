Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC280010
    Inherits eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(disposing As Boolean)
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC280010))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem16 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem
        Dim ToolTipItem17 As DevExpress.Utils.ToolTipItem
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipSeparatorItem8 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        SuperToolTip2 = New DevExpress.Utils.SuperToolTip()
        ToolTipTitleItem29 = New DevExpress.Utils.ToolTipTitleItem()
        ToolTipItem17 = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        ToolTipTitleItem30 = New DevExpress.Utils.ToolTipTitleItem()
        Me.wzcUpdate = New DevExpress.XtraWizard.WizardControl()
        Me.wzpWelcome = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.chkDoBackup = New DevExpress.XtraEditors.CheckEdit()
        Me.btnDetails = New DevExpress.XtraEditors.SimpleButton()
        Me.btnBulletin = New DevExpress.XtraEditors.SimpleButton()
        Me.lblWelcome = New DevExpress.XtraEditors.LabelControl()
        Me.wzpProgress = New DevExpress.XtraWizard.WizardPage()
        Me.grdProgress = New DevExpress.XtraGrid.GridControl()
        Me.grvProgress = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colProgressStep = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colProgressDescription = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colProgressStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repProgressPicture = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.colProgressAmount = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
        Me.colProgressMessage = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.wzpCompletion = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.scrCompletion = New DevExpress.XtraEditors.XtraScrollableControl()
        Me.lblCompletion = New DevExpress.XtraEditors.LabelControl()
        Me.wzpVerify = New DevExpress.XtraWizard.WizardPage()
        Me.btnVerifyAgain = New DevExpress.XtraEditors.SimpleButton()
        Me.grdVerify = New DevExpress.XtraGrid.GridControl()
        Me.grvVerify = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colVerifyStep = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colVerifyDescription = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colVerifyStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repVerifyPicture = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.colVerifyMessage = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.imcStatus = New DevExpress.Utils.ImageCollection(Me.components)
        Me.bhmForm = New DevExpress.Utils.Behaviors.BehaviorManager(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.wzcUpdate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wzcUpdate.SuspendLayout()
        Me.wzpWelcome.SuspendLayout()
        CType(Me.chkDoBackup.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wzpProgress.SuspendLayout()
        CType(Me.grdProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grvProgress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repProgressPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repProgressBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.wzpCompletion.SuspendLayout()
        Me.scrCompletion.SuspendLayout()
        Me.wzpVerify.SuspendLayout()
        CType(Me.grdVerify, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grvVerify, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repVerifyPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bhmForm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject(Global.af.ev(-1412543189)), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(790, 58)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.wzcUpdate)
        Me.ClientPanel.Size = New System.Drawing.Size(790, 517)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject(Global.af.ev(-1412544355)), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, Global.af.ev(-1412544309))
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, Global.af.ev(-1412544303))
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, Global.af.ev(-1412543709))
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, Global.af.ev(-1412543736))
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, Global.af.ev(-1412528803))
        '
        'wzcUpdate
        '
        Me.wzcUpdate.Controls.Add(Me.wzpWelcome)
        Me.wzcUpdate.Controls.Add(Me.wzpProgress)
        Me.wzcUpdate.Controls.Add(Me.wzpCompletion)
        Me.wzcUpdate.Controls.Add(Me.wzpVerify)
        Me.wzcUpdate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wzcUpdate.Name = Global.af.ev(-1412528711)
        Me.wzcUpdate.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.wzpWelcome, Me.wzpVerify, Me.wzpProgress, Me.wzpCompletion})
        Me.wzcUpdate.Size = New System.Drawing.Size(790, 517)
        Me.wzcUpdate.Text = Global.af.ev(-1412526573)
        Me.wzcUpdate.UseCancelButton = False
        Me.wzcUpdate.WizardStyle = DevExpress.XtraWizard.WizardStyle.WizardAero
        '
        'wzpWelcome
        '
        Me.wzpWelcome.Controls.Add(Me.chkDoBackup)
        Me.wzpWelcome.Controls.Add(Me.btnDetails)
        Me.wzpWelcome.Controls.Add(Me.btnBulletin)
        Me.wzpWelcome.Controls.Add(Me.lblWelcome)
        Me.wzpWelcome.Name = Global.af.ev(-1412528641)
        Me.wzpWelcome.Size = New System.Drawing.Size(730, 350)
        Me.wzpWelcome.Text = Global.af.ev(-1412526527)
        '
        'chkDoBackup
        '
        Me.chkDoBackup.Location = New System.Drawing.Point(13, 253)
        Me.chkDoBackup.MenuManager = Me.RibbonControl
        Me.chkDoBackup.Name = Global.af.ev(-1412529099)
        Me.chkDoBackup.Properties.Caption = Global.af.ev(-1412529123)
        Me.chkDoBackup.Size = New System.Drawing.Size(255, 20)
        Me.chkDoBackup.TabIndex = 3
        '
        'btnDetails
        '
        Me.btnDetails.ImageOptions.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.ImagesResources.Exit_32x32
        Me.btnDetails.Location = New System.Drawing.Point(13, 298)
        Me.btnDetails.Name = Global.af.ev(-1412526416)
        Me.btnDetails.Size = New System.Drawing.Size(144, 40)
        ToolTipTitleItem26.Text = Global.af.ev(-1412526436)
        ToolTipItem16.LeftIndent = 6
        ToolTipItem16.Text = Global.af.ev(-1412526361)
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = Global.af.ev(-1412561344)
        SuperToolTip1.Items.Add(ToolTipTitleItem26)
        SuperToolTip1.Items.Add(ToolTipItem16)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem8)
        SuperToolTip1.Items.Add(ToolTipTitleItem14)
        Me.btnDetails.SuperTip = SuperToolTip1
        Me.btnDetails.TabIndex = 2
        Me.btnDetails.Text = Global.af.ev(-1412526436)
        '
        'btnBulletin
        '
        Me.btnBulletin.ImageOptions.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.ImagesResources.Btn_Buscar
        Me.btnBulletin.Location = New System.Drawing.Point(627, 296)
        Me.btnBulletin.Name = Global.af.ev(-1412501142)
        Me.btnBulletin.Size = New System.Drawing.Size(90, 43)
        ToolTipTitleItem29.Text = Global.af.ev(-1412501132)
        ToolTipItem17.LeftIndent = 6
        ToolTipItem17.Text = Global.af.ev(-1412501182)
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = Global.af.ev(-1412561344)
        SuperToolTip2.Items.Add(ToolTipTitleItem29)
        SuperToolTip2.Items.Add(ToolTipItem17)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem9)
        SuperToolTip2.Items.Add(ToolTipTitleItem30)
        Me.btnBulletin.SuperTip = SuperToolTip2
        Me.btnBulletin.TabIndex = 1
        Me.btnBulletin.Text = Global.af.ev(-1412501132)
        Me.btnBulletin.Visible = False
        '
        'lblWelcome
        '
        Me.lblWelcome.AllowHtmlString = True
        Me.lblWelcome.Appearance.Font = New System.Drawing.Font(Global.af.ev(-1412550294), 8.5!)
        Me.lblWelcome.Appearance.Options.UseFont = True
        Me.lblWelcome.Appearance.Options.UseTextOptions = True
        Me.lblWelcome.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblWelcome.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblWelcome.LineLocation = DevExpress.XtraEditors.LineLocation.Bottom
        Me.lblWelcome.LineStyle = System.Drawing.Drawing2D.DashStyle.Custom
        Me.lblWelcome.LineVisible = True
        Me.lblWelcome.Location = New System.Drawing.Point(0, 3)
        Me.lblWelcome.Name = Global.af.ev(-1412529079)
        Me.lblWelcome.Size = New System.Drawing.Size(585, 77)
        Me.lblWelcome.TabIndex = 0
        Me.lblWelcome.Text = resources.GetString(Global.af.ev(-1412501021))
        '
        'wzpProgress
        '
        Me.wzpProgress.AllowBack = False
        Me.wzpProgress.Controls.Add(Me.grdProgress)
        Me.wzpProgress.Name = Global.af.ev(-1412528273)
        Me.wzpProgress.Size = New System.Drawing.Size(730, 350)
        Me.wzpProgress.Text = Global.af.ev(-1412528265)
        '
        'grdProgress
        '
        Me.grdProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdProgress.Location = New System.Drawing.Point(0, 0)
        Me.grdProgress.MainView = Me.grvProgress
        Me.grdProgress.MenuManager = Me.RibbonControl
        Me.grdProgress.Name = Global.af.ev(-1412528300)
        Me.grdProgress.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repProgressBar, Me.repProgressPicture})
        Me.grdProgress.Size = New System.Drawing.Size(730, 350)
        Me.grdProgress.TabIndex = 0
        Me.grdProgress.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grvProgress})
        '
        'grvProgress
        '
        Me.grvProgress.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colProgressStep, Me.colProgressDescription, Me.colProgressStatus, Me.colProgressAmount, Me.colProgressMessage})
        Me.grvProgress.GridControl = Me.grdProgress
        Me.grvProgress.Name = Global.af.ev(-1412528195)
        Me.grvProgress.OptionsView.ShowGroupPanel = False
        '
        'colProgressStep
        '
        Me.colProgressStep.Caption = Global.af.ev(-1412528253)
        Me.colProgressStep.FieldName = Global.af.ev(-1412553080)
        Me.colProgressStep.Name = Global.af.ev(-1412546792)
        Me.colProgressStep.OptionsColumn.AllowEdit = False
        Me.colProgressStep.OptionsColumn.ReadOnly = True
        Me.colProgressStep.Visible = True
        Me.colProgressStep.VisibleIndex = 0
        Me.colProgressStep.Width = 62
        '
        'colProgressDescription
        '
        Me.colProgressDescription.Caption = Global.af.ev(-1412553087)
        Me.colProgressDescription.FieldName = Global.af.ev(-1412553087)
        Me.colProgressDescription.Name = Global.af.ev(-1412528227)
        Me.colProgressDescription.OptionsColumn.AllowEdit = False
        Me.colProgressDescription.OptionsColumn.ReadOnly = True
        Me.colProgressDescription.Visible = True
        Me.colProgressDescription.VisibleIndex = 1
        Me.colProgressDescription.Width = 183
        '
        'colProgressStatus
        '
        Me.colProgressStatus.Caption = Global.af.ev(-1412553145)
        Me.colProgressStatus.ColumnEdit = Me.repProgressPicture
        Me.colProgressStatus.FieldName = Global.af.ev(-1412553145)
        Me.colProgressStatus.Name = Global.af.ev(-1412528157)
        Me.colProgressStatus.OptionsColumn.AllowEdit = False
        Me.colProgressStatus.OptionsColumn.ReadOnly = True
        Me.colProgressStatus.Visible = True
        Me.colProgressStatus.VisibleIndex = 2
        Me.colProgressStatus.Width = 183
        '
        'repProgressPicture
        '
        Me.repProgressPicture.Name = Global.af.ev(-1412528181)
        '
        'colProgressAmount
        '
        Me.colProgressAmount.Caption = Global.af.ev(-1412552664)
        Me.colProgressAmount.ColumnEdit = Me.repProgressBar
        Me.colProgressAmount.FieldName = Global.af.ev(-1412552664)
        Me.colProgressAmount.Name = Global.af.ev(-1412528596)
        Me.colProgressAmount.OptionsColumn.AllowEdit = False
        Me.colProgressAmount.OptionsColumn.ReadOnly = True
        Me.colProgressAmount.Visible = True
        Me.colProgressAmount.VisibleIndex = 3
        Me.colProgressAmount.Width = 183
        '
        'repProgressBar
        '
        Me.repProgressBar.Name = Global.af.ev(-1412528588)
        Me.repProgressBar.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
        Me.repProgressBar.ShowTitle = True
        '
        'colProgressMessage
        '
        Me.colProgressMessage.Caption = Global.af.ev(-1412553938)
        Me.colProgressMessage.FieldName = Global.af.ev(-1412553938)
        Me.colProgressMessage.Name = Global.af.ev(-1412528619)
        Me.colProgressMessage.OptionsColumn.AllowEdit = False
        Me.colProgressMessage.OptionsColumn.ReadOnly = True
        Me.colProgressMessage.Visible = True
        Me.colProgressMessage.VisibleIndex = 4
        Me.colProgressMessage.Width = 184
        '
        'wzpCompletion
        '
        Me.wzpCompletion.AllowBack = False
        Me.wzpCompletion.Controls.Add(Me.scrCompletion)
        Me.wzpCompletion.Name = Global.af.ev(-1412528515)
        Me.wzpCompletion.Size = New System.Drawing.Size(730, 350)
        Me.wzpCompletion.Text = Global.af.ev(-1412501054)
        '
        'scrCompletion
        '
        Me.scrCompletion.Controls.Add(Me.lblCompletion)
        Me.scrCompletion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scrCompletion.Location = New System.Drawing.Point(0, 0)
        Me.scrCompletion.Name = Global.af.ev(-1412528457)
        Me.scrCompletion.Size = New System.Drawing.Size(730, 350)
        Me.scrCompletion.TabIndex = 1
        '
        'lblCompletion
        '
        Me.lblCompletion.AllowHtmlString = True
        Me.lblCompletion.Appearance.Options.UseTextOptions = True
        Me.lblCompletion.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblCompletion.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.lblCompletion.LineLocation = DevExpress.XtraEditors.LineLocation.Bottom
        Me.lblCompletion.LineStyle = System.Drawing.Drawing2D.DashStyle.Custom
        Me.lblCompletion.LineVisible = True
        Me.lblCompletion.Location = New System.Drawing.Point(3, 20)
        Me.lblCompletion.Name = Global.af.ev(-1412528492)
        Me.lblCompletion.Size = New System.Drawing.Size(617, 74)
        Me.lblCompletion.TabIndex = 0
        Me.lblCompletion.Text = resources.GetString(Global.af.ev(-1412528397))
        '
        'wzpVerify
        '
        Me.wzpVerify.Controls.Add(Me.btnVerifyAgain)
        Me.wzpVerify.Controls.Add(Me.grdVerify)
        Me.wzpVerify.Name = Global.af.ev(-1412528425)
        Me.wzpVerify.Size = New System.Drawing.Size(730, 350)
        Me.wzpVerify.Text = Global.af.ev(-1412527810)
        '
        'btnVerifyAgain
        '
        Me.btnVerifyAgain.Appearance.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.ImagesResources.Btn_CancelarNew
        Me.btnVerifyAgain.Appearance.Options.UseImage = True
        Me.btnVerifyAgain.ImageOptions.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.ImagesResources.Btn_CancelarNew
        Me.btnVerifyAgain.Location = New System.Drawing.Point(641, 310)
        Me.btnVerifyAgain.Name = Global.af.ev(-1412527765)
        Me.btnVerifyAgain.Size = New System.Drawing.Size(69, 23)
        Me.btnVerifyAgain.TabIndex = 2
        Me.btnVerifyAgain.Text = Global.af.ev(-1412530411)
        '
        'grdVerify
        '
        Me.grdVerify.Location = New System.Drawing.Point(3, 3)
        Me.grdVerify.MainView = Me.grvVerify
        Me.grdVerify.MenuManager = Me.RibbonControl
        Me.grdVerify.Name = Global.af.ev(-1412527756)
        Me.grdVerify.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.repVerifyPicture})
        Me.grdVerify.Size = New System.Drawing.Size(724, 285)
        Me.grdVerify.TabIndex = 1
        Me.grdVerify.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.grvVerify})
        '
        'grvVerify
        '
        Me.grvVerify.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colVerifyStep, Me.colVerifyDescription, Me.colVerifyStatus, Me.colVerifyMessage})
        Me.grvVerify.GridControl = Me.grdVerify
        Me.grvVerify.Name = Global.af.ev(-1412527780)
        Me.grvVerify.OptionsView.ShowGroupPanel = False
        '
        'colVerifyStep
        '
        Me.colVerifyStep.Caption = Global.af.ev(-1412528253)
        Me.colVerifyStep.FieldName = Global.af.ev(-1412553080)
        Me.colVerifyStep.Name = Global.af.ev(-1412527711)
        Me.colVerifyStep.OptionsColumn.AllowEdit = False
        Me.colVerifyStep.OptionsColumn.ReadOnly = True
        Me.colVerifyStep.Visible = True
        Me.colVerifyStep.VisibleIndex = 0
        Me.colVerifyStep.Width = 73
        '
        'colVerifyDescription
        '
        Me.colVerifyDescription.Caption = Global.af.ev(-1412527692)
        Me.colVerifyDescription.FieldName = Global.af.ev(-1412553087)
        Me.colVerifyDescription.Name = Global.af.ev(-1412527720)
        Me.colVerifyDescription.OptionsColumn.AllowEdit = False
        Me.colVerifyDescription.OptionsColumn.ReadOnly = True
        Me.colVerifyDescription.Visible = True
        Me.colVerifyDescription.VisibleIndex = 1
        Me.colVerifyDescription.Width = 152
        '
        'colVerifyStatus
        '
        Me.colVerifyStatus.Caption = Global.af.ev(-1412545734)
        Me.colVerifyStatus.ColumnEdit = Me.repVerifyPicture
        Me.colVerifyStatus.FieldName = Global.af.ev(-1412553145)
        Me.colVerifyStatus.Name = Global.af.ev(-1412527642)
        Me.colVerifyStatus.OptionsColumn.AllowEdit = False
        Me.colVerifyStatus.OptionsColumn.ReadOnly = True
        Me.colVerifyStatus.Visible = True
        Me.colVerifyStatus.VisibleIndex = 2
        Me.colVerifyStatus.Width = 67
        '
        'repVerifyPicture
        '
        Me.repVerifyPicture.Name = Global.af.ev(-1412527667)
        '
        'colVerifyMessage
        '
        Me.colVerifyMessage.Caption = Global.af.ev(-1412528082)
        Me.colVerifyMessage.FieldName = Global.af.ev(-1412553938)
        Me.colVerifyMessage.Name = Global.af.ev(-1412528080)
        Me.colVerifyMessage.OptionsColumn.AllowEdit = False
        Me.colVerifyMessage.OptionsColumn.ReadOnly = True
        Me.colVerifyMessage.Visible = True
        Me.colVerifyMessage.VisibleIndex = 3
        Me.colVerifyMessage.Width = 400
        '
        'imcStatus
        '
        Me.imcStatus.ImageStream = CType(resources.GetObject(Global.af.ev(-1412542050)), DevExpress.Utils.ImageCollectionStreamer)
        Me.imcStatus.Images.SetKeyName(0, Global.af.ev(-1412545859))
        Me.imcStatus.Images.SetKeyName(1, Global.af.ev(-1412528101))
        Me.imcStatus.Images.SetKeyName(2, Global.af.ev(-1412528019))
        Me.imcStatus.Images.SetKeyName(3, Global.af.ev(-1412528001))
        '
        'xCNC280010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(790, 599)
        Me.ControlBox = False
        Me.FechaCreacionFormulario = New Date(2019, 11, 1, 0, 0, 0, 0)
        Me.FechaModificacionFormulario = New Date(2019, 12, 2, 0, 0, 0, 0)
        Me.IconOptions.Icon = CType(resources.GetObject(Global.af.ev(-1412501454)), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = Global.af.ev(-1412501484)
        Me.ProgramadorAutor = Global.af.ev(-1412501403)
        Me.ProgramadorUltimaModificación = Global.af.ev(-1412501386)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = Global.af.ev(-1412501433)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.wzcUpdate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wzcUpdate.ResumeLayout(False)
        Me.wzpWelcome.ResumeLayout(False)
        CType(Me.chkDoBackup.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wzpProgress.ResumeLayout(False)
        CType(Me.grdProgress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grvProgress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repProgressPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repProgressBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.wzpCompletion.ResumeLayout(False)
        Me.scrCompletion.ResumeLayout(False)
        Me.wzpVerify.ResumeLayout(False)
        CType(Me.grdVerify, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grvVerify, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repVerifyPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bhmForm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents wzcUpdate As DevExpress.XtraWizard.WizardControl
    Friend WithEvents wzpWelcome As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents wzpProgress As DevExpress.XtraWizard.WizardPage
    Friend WithEvents grdProgress As DevExpress.XtraGrid.GridControl
    Friend WithEvents grvProgress As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents wzpCompletion As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents colProgressStep As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colProgressDescription As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colProgressStatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colProgressAmount As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colProgressMessage As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents repProgressPicture As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents repProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Private WithEvents imcStatus As DevExpress.Utils.ImageCollection
    Friend WithEvents lblWelcome As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblCompletion As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnBulletin As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents bhmForm As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents btnDetails As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents wzpVerify As DevExpress.XtraWizard.WizardPage
    Friend WithEvents grdVerify As DevExpress.XtraGrid.GridControl
    Friend WithEvents grvVerify As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents colVerifyStep As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colVerifyDescription As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colVerifyStatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents repVerifyPicture As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents colVerifyMessage As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents btnVerifyAgain As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents scrCompletion As DevExpress.XtraEditors.XtraScrollableControl
    Friend WithEvents chkDoBackup As DevExpress.XtraEditors.CheckEdit
End Class
End Namespace

Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls
Imports DevExpress.XtraGrid.Columns

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CC130010
    Inherits WinForms.MinetraGeneralXtraForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CC130010))
        Me.ImportLibraryWizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.ListControlItemsWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ListControlItemsLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.LibraryDescriptionLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.ListControlItemsListBoxControl = New DevExpress.XtraEditors.ListBoxControl()
        Me.ListControlItemsLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LibraryDescriptionLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CompletionWizardPage = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.ListControlLibraryLicenseInfoWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ListControlLibraryLicenseInfoLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.LicenseDescriptionLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.ListControlLibraryLicenseInfoListBoxControl = New DevExpress.XtraEditors.ListBoxControl()
        Me.ListControlLicenseInfoWizardPageLayout = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LicenseDescriptionrLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MasterDetailWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.MasterDetailLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.MasterDetailGridControl = New DevExpress.XtraGrid.GridControl()
        Me.AdministrationGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DescriptionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.EnabledGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ActiveGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DetailGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItemMasterDetailGridView = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportLibraryWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.ImportLibraryWizardPageLayout = New DevExpress.XtraLayout.LayoutControl()
        Me.CreateProjectXtraUserControl = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl()
        Me.ImportLibraryWizardPageLayoutGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItemCreateProject = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProgressWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.LibraryProgressLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.ImportLibrarySimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LibraryProgressGridControl = New DevExpress.XtraGrid.GridControl()
        Me.LibraryProgressGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProgressGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StageGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MessageGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DateTimeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImportRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.ImportProgressLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.ImportLayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportLayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ImportEmptySpaceItem = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.ImportLibraryWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportLibraryWizardControl.SuspendLayout()
        Me.ListControlItemsWizardPage.SuspendLayout()
        CType(Me.ListControlItemsLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListControlItemsLayoutControl.SuspendLayout()
        CType(Me.ListControlItemsListBoxControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListControlItemsLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LibraryDescriptionLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListControlLibraryLicenseInfoWizardPage.SuspendLayout()
        CType(Me.ListControlLibraryLicenseInfoLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListControlLibraryLicenseInfoLayoutControl.SuspendLayout()
        CType(Me.ListControlLibraryLicenseInfoListBoxControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ListControlLicenseInfoWizardPageLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LicenseDescriptionrLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MasterDetailWizardPage.SuspendLayout()
        CType(Me.MasterDetailLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MasterDetailLayoutControl.SuspendLayout()
        CType(Me.MasterDetailGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdministrationGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DetailGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemMasterDetailGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportLibraryWizardPage.SuspendLayout()
        CType(Me.ImportLibraryWizardPageLayout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportLibraryWizardPageLayout.SuspendLayout()
        CType(Me.ImportLibraryWizardPageLayoutGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItemCreateProject, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProgressWizardPage.SuspendLayout()
        CType(Me.LibraryProgressLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LibraryProgressLayoutControl.SuspendLayout()
        CType(Me.LibraryProgressGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LibraryProgressGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportProgressLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportLayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportLayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImportEmptySpaceItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusMinetraXtraStatusBar
        '
        Me.StatusMinetraXtraStatusBar.Version = "5.2.2.6"
        '
        'ImportLibraryWizardControl
        '
        Me.ImportLibraryWizardControl.CancelText = "Cancelar"
        Me.ImportLibraryWizardControl.Controls.Add(Me.WelcomeWizardPage)
        Me.ImportLibraryWizardControl.Controls.Add(Me.ListControlItemsWizardPage)
        Me.ImportLibraryWizardControl.Controls.Add(Me.CompletionWizardPage)
        Me.ImportLibraryWizardControl.Controls.Add(Me.ListControlLibraryLicenseInfoWizardPage)
        Me.ImportLibraryWizardControl.Controls.Add(Me.MasterDetailWizardPage)
        Me.ImportLibraryWizardControl.Controls.Add(Me.ImportLibraryWizardPage)
        Me.ImportLibraryWizardControl.Controls.Add(Me.ProgressWizardPage)
        Me.ImportLibraryWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImportLibraryWizardControl.FinishText = "Concluir"
        Me.ImportLibraryWizardControl.HeaderImage = CType(resources.GetObject("ImportLibraryWizardControl.HeaderImage"), System.Drawing.Image)
        Me.ImportLibraryWizardControl.HelpText = "Ayuda"
        Me.ImportLibraryWizardControl.Image = CType(resources.GetObject("ImportLibraryWizardControl.Image"), System.Drawing.Image)
        Me.ImportLibraryWizardControl.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ImportLibraryWizardControl.Location = New System.Drawing.Point(0, 0)
        Me.ImportLibraryWizardControl.Name = "ImportLibraryWizardControl"
        Me.ImportLibraryWizardControl.NextText = "Próximo"
        Me.ImportLibraryWizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage, Me.ListControlItemsWizardPage, Me.ListControlLibraryLicenseInfoWizardPage, Me.MasterDetailWizardPage, Me.ImportLibraryWizardPage, Me.ProgressWizardPage, Me.CompletionWizardPage})
        Me.ImportLibraryWizardControl.PreviousText = "Anterior"
        Me.ImportLibraryWizardControl.Size = New System.Drawing.Size(774, 517)
        Me.ImportLibraryWizardControl.Text = "Indique aqui los datos necesarios para importar la biblioteca"
        Me.ImportLibraryWizardControl.TitleImage = CType(resources.GetObject("ImportLibraryWizardControl.TitleImage"), System.Drawing.Image)
        '
        'WelcomeWizardPage
        '
        Me.WelcomeWizardPage.IntroductionText = resources.GetString("WelcomeWizardPage.IntroductionText")
        Me.WelcomeWizardPage.Name = "WelcomeWizardPage"
        Me.WelcomeWizardPage.ProceedText = "Presione siguiente para iniciar el proceso"
        Me.WelcomeWizardPage.Size = New System.Drawing.Size(557, 384)
        Me.WelcomeWizardPage.Text = "Asistente para la Importación de Biblioteca"
        '
        'ListControlItemsWizardPage
        '
        Me.ListControlItemsWizardPage.Controls.Add(Me.ListControlItemsLayoutControl)
        Me.ListControlItemsWizardPage.DescriptionText = "----"
        Me.ListControlItemsWizardPage.Name = "ListControlItemsWizardPage"
        Me.ListControlItemsWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.ListControlItemsWizardPage.Text = "Seleccione el tipo de biblioteca a importar"
        '
        'ListControlItemsLayoutControl
        '
        Me.ListControlItemsLayoutControl.Controls.Add(Me.LibraryDescriptionLabelControl)
        Me.ListControlItemsLayoutControl.Controls.Add(Me.ListControlItemsListBoxControl)
        Me.ListControlItemsLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListControlItemsLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.ListControlItemsLayoutControl.Name = "ListControlItemsLayoutControl"
        Me.ListControlItemsLayoutControl.Root = Me.ListControlItemsLayoutControlGroup
        Me.ListControlItemsLayoutControl.Size = New System.Drawing.Size(742, 372)
        Me.ListControlItemsLayoutControl.TabIndex = 0
        Me.ListControlItemsLayoutControl.Text = "LayoutControl1"
        '
        'LibraryDescriptionLabelControl
        '
        Me.LibraryDescriptionLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LibraryDescriptionLabelControl.Location = New System.Drawing.Point(12, 347)
        Me.LibraryDescriptionLabelControl.Name = "LibraryDescriptionLabelControl"
        Me.LibraryDescriptionLabelControl.Size = New System.Drawing.Size(718, 13)
        Me.LibraryDescriptionLabelControl.StyleController = Me.ListControlItemsLayoutControl
        Me.LibraryDescriptionLabelControl.TabIndex = 5
        '
        'ListControlItemsListBoxControl
        '
        Me.ListControlItemsListBoxControl.Location = New System.Drawing.Point(12, 12)
        Me.ListControlItemsListBoxControl.Name = "ListControlItemsListBoxControl"
        Me.ListControlItemsListBoxControl.Size = New System.Drawing.Size(718, 331)
        Me.ListControlItemsListBoxControl.StyleController = Me.ListControlItemsLayoutControl
        Me.ListControlItemsListBoxControl.TabIndex = 4
        '
        'ListControlItemsLayoutControlGroup
        '
        Me.ListControlItemsLayoutControlGroup.CustomizationFormText = "ListControlItemsLayoutControlGroup"
        Me.ListControlItemsLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.ListControlItemsLayoutControlGroup.GroupBordersVisible = False
        Me.ListControlItemsLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LibraryDescriptionLayoutControlItem})
        Me.ListControlItemsLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.ListControlItemsLayoutControlGroup.Name = "ListControlItemsLayoutControlGroup"
        Me.ListControlItemsLayoutControlGroup.Size = New System.Drawing.Size(742, 372)
        Me.ListControlItemsLayoutControlGroup.Text = "ListControlItemsLayoutControlGroup"
        Me.ListControlItemsLayoutControlGroup.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ListControlItemsListBoxControl
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(722, 335)
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'LibraryDescriptionLayoutControlItem
        '
        Me.LibraryDescriptionLayoutControlItem.Control = Me.LibraryDescriptionLabelControl
        Me.LibraryDescriptionLayoutControlItem.CustomizationFormText = "LibraryDescriptionLayoutControlItem"
        Me.LibraryDescriptionLayoutControlItem.Location = New System.Drawing.Point(0, 335)
        Me.LibraryDescriptionLayoutControlItem.Name = "LibraryDescriptionLayoutControlItem"
        Me.LibraryDescriptionLayoutControlItem.Size = New System.Drawing.Size(722, 17)
        Me.LibraryDescriptionLayoutControlItem.Text = "LibraryDescriptionLayoutControlItem"
        Me.LibraryDescriptionLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.LibraryDescriptionLayoutControlItem.TextToControlDistance = 0
        Me.LibraryDescriptionLayoutControlItem.TextVisible = False
        '
        'CompletionWizardPage
        '
        Me.CompletionWizardPage.FinishText = "Punto final del asistente."
        Me.CompletionWizardPage.Name = "CompletionWizardPage"
        Me.CompletionWizardPage.ProceedText = "Presione concluir para iniciar el proceso de importación de la biblioteca."
        Me.CompletionWizardPage.Size = New System.Drawing.Size(557, 384)
        Me.CompletionWizardPage.Text = "Proceso de Importación de Biblioteca"
        '
        'ListControlLibraryLicenseInfoWizardPage
        '
        Me.ListControlLibraryLicenseInfoWizardPage.Controls.Add(Me.ListControlLibraryLicenseInfoLayoutControl)
        Me.ListControlLibraryLicenseInfoWizardPage.DescriptionText = "Seleccione la licencia asociada a la biblioteca que va a desarrollar."
        Me.ListControlLibraryLicenseInfoWizardPage.Name = "ListControlLibraryLicenseInfoWizardPage"
        Me.ListControlLibraryLicenseInfoWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.ListControlLibraryLicenseInfoWizardPage.Text = "Indique aqui los datos necesarios para importar la biblioteca"
        '
        'ListControlLibraryLicenseInfoLayoutControl
        '
        Me.ListControlLibraryLicenseInfoLayoutControl.Controls.Add(Me.LicenseDescriptionLabelControl)
        Me.ListControlLibraryLicenseInfoLayoutControl.Controls.Add(Me.ListControlLibraryLicenseInfoListBoxControl)
        Me.ListControlLibraryLicenseInfoLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListControlLibraryLicenseInfoLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.ListControlLibraryLicenseInfoLayoutControl.Name = "ListControlLibraryLicenseInfoLayoutControl"
        Me.ListControlLibraryLicenseInfoLayoutControl.Root = Me.ListControlLicenseInfoWizardPageLayout
        Me.ListControlLibraryLicenseInfoLayoutControl.Size = New System.Drawing.Size(742, 372)
        Me.ListControlLibraryLicenseInfoLayoutControl.TabIndex = 0
        Me.ListControlLibraryLicenseInfoLayoutControl.Text = "LayoutControl1"
        '
        'LicenseDescriptionLabelControl
        '
        Me.LicenseDescriptionLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.LicenseDescriptionLabelControl.Location = New System.Drawing.Point(12, 347)
        Me.LicenseDescriptionLabelControl.Name = "LicenseDescriptionLabelControl"
        Me.LicenseDescriptionLabelControl.Size = New System.Drawing.Size(718, 13)
        Me.LicenseDescriptionLabelControl.StyleController = Me.ListControlLibraryLicenseInfoLayoutControl
        Me.LicenseDescriptionLabelControl.TabIndex = 5
        '
        'ListControlLibraryLicenseInfoListBoxControl
        '
        Me.ListControlLibraryLicenseInfoListBoxControl.Location = New System.Drawing.Point(12, 12)
        Me.ListControlLibraryLicenseInfoListBoxControl.Name = "ListControlLibraryLicenseInfoListBoxControl"
        Me.ListControlLibraryLicenseInfoListBoxControl.Size = New System.Drawing.Size(718, 331)
        Me.ListControlLibraryLicenseInfoListBoxControl.StyleController = Me.ListControlLibraryLicenseInfoLayoutControl
        Me.ListControlLibraryLicenseInfoListBoxControl.TabIndex = 4
        '
        'ListControlLicenseInfoWizardPageLayout
        '
        Me.ListControlLicenseInfoWizardPageLayout.CustomizationFormText = "ListControlLicenseInfoWizardPageLayout"
        Me.ListControlLicenseInfoWizardPageLayout.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.ListControlLicenseInfoWizardPageLayout.GroupBordersVisible = False
        Me.ListControlLicenseInfoWizardPageLayout.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LicenseDescriptionrLayoutControlItem})
        Me.ListControlLicenseInfoWizardPageLayout.Location = New System.Drawing.Point(0, 0)
        Me.ListControlLicenseInfoWizardPageLayout.Name = "ListControlLicenseInfoWizardPageLayout"
        Me.ListControlLicenseInfoWizardPageLayout.Size = New System.Drawing.Size(742, 372)
        Me.ListControlLicenseInfoWizardPageLayout.Text = "ListControlLicenseInfoWizardPageLayout"
        Me.ListControlLicenseInfoWizardPageLayout.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.ListControlLibraryLicenseInfoListBoxControl
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(722, 335)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'LicenseDescriptionrLayoutControlItem
        '
        Me.LicenseDescriptionrLayoutControlItem.Control = Me.LicenseDescriptionLabelControl
        Me.LicenseDescriptionrLayoutControlItem.CustomizationFormText = "LicenseDescriptionrLayoutControlItem"
        Me.LicenseDescriptionrLayoutControlItem.Location = New System.Drawing.Point(0, 335)
        Me.LicenseDescriptionrLayoutControlItem.Name = "LicenseDescriptionrLayoutControlItem"
        Me.LicenseDescriptionrLayoutControlItem.Size = New System.Drawing.Size(722, 17)
        Me.LicenseDescriptionrLayoutControlItem.Text = "LicenseDescriptionrLayoutControlItem"
        Me.LicenseDescriptionrLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.LicenseDescriptionrLayoutControlItem.TextToControlDistance = 0
        Me.LicenseDescriptionrLayoutControlItem.TextVisible = False
        '
        'MasterDetailWizardPage
        '
        Me.MasterDetailWizardPage.Controls.Add(Me.MasterDetailLayoutControl)
        Me.MasterDetailWizardPage.DescriptionText = "Seleccione el proyecto que desea integrar a su licencia."
        Me.MasterDetailWizardPage.Name = "MasterDetailWizardPage"
        Me.MasterDetailWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.MasterDetailWizardPage.Text = "Indique aqui los datos necesarios para importar la biblioteca"
        '
        'MasterDetailLayoutControl
        '
        Me.MasterDetailLayoutControl.Controls.Add(Me.MasterDetailGridControl)
        Me.MasterDetailLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MasterDetailLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.MasterDetailLayoutControl.Name = "MasterDetailLayoutControl"
        Me.MasterDetailLayoutControl.Root = Me.LayoutControlGroup1
        Me.MasterDetailLayoutControl.Size = New System.Drawing.Size(742, 372)
        Me.MasterDetailLayoutControl.TabIndex = 0
        Me.MasterDetailLayoutControl.Text = "LayoutControl1"
        '
        'MasterDetailGridControl
        '
        Me.MasterDetailGridControl.Location = New System.Drawing.Point(12, 12)
        Me.MasterDetailGridControl.MainView = Me.AdministrationGridView
        Me.MasterDetailGridControl.Name = "MasterDetailGridControl"
        Me.MasterDetailGridControl.Size = New System.Drawing.Size(718, 348)
        Me.MasterDetailGridControl.TabIndex = 4
        Me.MasterDetailGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AdministrationGridView, Me.DetailGridView})
        '
        'AdministrationGridView
        '
        Me.AdministrationGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdGridColumn, Me.DescriptionGridColumn, Me.EnabledGridColumn, Me.ActiveGridColumn})
        Me.AdministrationGridView.GridControl = Me.MasterDetailGridControl
        Me.AdministrationGridView.Name = "AdministrationGridView"
        Me.AdministrationGridView.OptionsBehavior.Editable = False
        Me.AdministrationGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.AdministrationGridView.OptionsView.ShowGroupPanel = False
        '
        'IdGridColumn
        '
        Me.IdGridColumn.Caption = "Id"
        Me.IdGridColumn.FieldName = "Id"
        Me.IdGridColumn.Name = "IdGridColumn"
        Me.IdGridColumn.OptionsColumn.AllowEdit = False
        Me.IdGridColumn.OptionsColumn.AllowFocus = False
        Me.IdGridColumn.OptionsColumn.ReadOnly = True
        Me.IdGridColumn.Visible = True
        Me.IdGridColumn.VisibleIndex = 0
        '
        'DescriptionGridColumn
        '
        Me.DescriptionGridColumn.Caption = "Description"
        Me.DescriptionGridColumn.FieldName = "Name"
        Me.DescriptionGridColumn.Name = "DescriptionGridColumn"
        Me.DescriptionGridColumn.OptionsColumn.AllowEdit = False
        Me.DescriptionGridColumn.OptionsColumn.AllowFocus = False
        Me.DescriptionGridColumn.OptionsColumn.ReadOnly = True
        Me.DescriptionGridColumn.Visible = True
        Me.DescriptionGridColumn.VisibleIndex = 1
        '
        'EnabledGridColumn
        '
        Me.EnabledGridColumn.Caption = "Enabled"
        Me.EnabledGridColumn.DisplayFormat.FormatString = "d"
        Me.EnabledGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.EnabledGridColumn.FieldName = "Enabled"
        Me.EnabledGridColumn.Name = "EnabledGridColumn"
        Me.EnabledGridColumn.OptionsColumn.AllowEdit = False
        Me.EnabledGridColumn.OptionsColumn.AllowFocus = False
        Me.EnabledGridColumn.OptionsColumn.ReadOnly = True
        Me.EnabledGridColumn.Visible = True
        Me.EnabledGridColumn.VisibleIndex = 2
        '
        'ActiveGridColumn
        '
        Me.ActiveGridColumn.Caption = "Active"
        Me.ActiveGridColumn.FieldName = "Active"
        Me.ActiveGridColumn.Name = "ActiveGridColumn"
        Me.ActiveGridColumn.OptionsColumn.AllowEdit = False
        Me.ActiveGridColumn.OptionsColumn.AllowFocus = False
        Me.ActiveGridColumn.OptionsColumn.ReadOnly = True
        Me.ActiveGridColumn.Visible = True
        Me.ActiveGridColumn.VisibleIndex = 3
        '
        'DetailGridView
        '
        Me.DetailGridView.GridControl = Me.MasterDetailGridControl
        Me.DetailGridView.Name = "DetailGridView"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItemMasterDetailGridView})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(742, 372)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItemMasterDetailGridView
        '
        Me.LayoutControlItemMasterDetailGridView.Control = Me.MasterDetailGridControl
        Me.LayoutControlItemMasterDetailGridView.CustomizationFormText = "LayoutControlItemCreateProject"
        Me.LayoutControlItemMasterDetailGridView.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItemMasterDetailGridView.Name = "LayoutControlItemMasterDetailGridView"
        Me.LayoutControlItemMasterDetailGridView.Size = New System.Drawing.Size(722, 352)
        Me.LayoutControlItemMasterDetailGridView.Text = "LayoutControlItemMasterDetailGridView"
        Me.LayoutControlItemMasterDetailGridView.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemMasterDetailGridView.TextToControlDistance = 0
        Me.LayoutControlItemMasterDetailGridView.TextVisible = False
        '
        'ImportLibraryWizardPage
        '
        Me.ImportLibraryWizardPage.Controls.Add(Me.ImportLibraryWizardPageLayout)
        Me.ImportLibraryWizardPage.DescriptionText = "Indique aqui los datos necesarios para importar la biblioteca."
        Me.ImportLibraryWizardPage.Name = "ImportLibraryWizardPage"
        Me.ImportLibraryWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.ImportLibraryWizardPage.Text = "Indique aqui los datos necesarios para importar la biblioteca"
        '
        'ImportLibraryWizardPageLayout
        '
        Me.ImportLibraryWizardPageLayout.Controls.Add(Me.CreateProjectXtraUserControl)
        Me.ImportLibraryWizardPageLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImportLibraryWizardPageLayout.Location = New System.Drawing.Point(0, 0)
        Me.ImportLibraryWizardPageLayout.Name = "ImportLibraryWizardPageLayout"
        Me.ImportLibraryWizardPageLayout.Root = Me.ImportLibraryWizardPageLayoutGroup
        Me.ImportLibraryWizardPageLayout.Size = New System.Drawing.Size(742, 372)
        Me.ImportLibraryWizardPageLayout.TabIndex = 0
        Me.ImportLibraryWizardPageLayout.Text = "LayoutControl1"
        '
        'CreateProjectXtraUserControl
        '
        Me.CreateProjectXtraUserControl.AllowSelectDatabaseCreation = False
        Me.CreateProjectXtraUserControl.CreateDatabases = True
        Me.CreateProjectXtraUserControl.LicenseInfo = Nothing
        Me.CreateProjectXtraUserControl.LicenseServiceProxy = Nothing
        Me.CreateProjectXtraUserControl.Location = New System.Drawing.Point(12, 12)
        Me.CreateProjectXtraUserControl.Name = "CreateProjectXtraUserControl"
        Me.CreateProjectXtraUserControl.ProjectInfo = Nothing
        Me.CreateProjectXtraUserControl.ReadOnly = True
        Me.CreateProjectXtraUserControl.ShowProjectInfo = True
        Me.CreateProjectXtraUserControl.Size = New System.Drawing.Size(718, 348)
        Me.CreateProjectXtraUserControl.TabIndex = 4
        '
        'ImportLibraryWizardPageLayoutGroup
        '
        Me.ImportLibraryWizardPageLayoutGroup.CustomizationFormText = "ImportLibraryWizardPageLayoutGroup"
        Me.ImportLibraryWizardPageLayoutGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.ImportLibraryWizardPageLayoutGroup.GroupBordersVisible = False
        Me.ImportLibraryWizardPageLayoutGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItemCreateProject})
        Me.ImportLibraryWizardPageLayoutGroup.Location = New System.Drawing.Point(0, 0)
        Me.ImportLibraryWizardPageLayoutGroup.Name = "ImportLibraryWizardPageLayoutGroup"
        Me.ImportLibraryWizardPageLayoutGroup.Size = New System.Drawing.Size(742, 372)
        Me.ImportLibraryWizardPageLayoutGroup.Text = "ImportLibraryWizardPageLayoutGroup"
        Me.ImportLibraryWizardPageLayoutGroup.TextVisible = False
        '
        'LayoutControlItemCreateProject
        '
        Me.LayoutControlItemCreateProject.Control = Me.CreateProjectXtraUserControl
        Me.LayoutControlItemCreateProject.CustomizationFormText = "LayoutControlItemCreateProject"
        Me.LayoutControlItemCreateProject.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItemCreateProject.Name = "LayoutControlItemCreateProject"
        Me.LayoutControlItemCreateProject.Size = New System.Drawing.Size(722, 352)
        Me.LayoutControlItemCreateProject.Text = "LayoutControlItemCreateProject"
        Me.LayoutControlItemCreateProject.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItemCreateProject.TextToControlDistance = 0
        Me.LayoutControlItemCreateProject.TextVisible = False
        '
        'ProgressWizardPage
        '
        Me.ProgressWizardPage.Controls.Add(Me.LibraryProgressLayoutControl)
        Me.ProgressWizardPage.DescriptionText = "Indique aqui los datos necesarios para importar la biblioteca."
        Me.ProgressWizardPage.Name = "ProgressWizardPage"
        Me.ProgressWizardPage.Size = New System.Drawing.Size(742, 372)
        Me.ProgressWizardPage.Text = "Indique aqui los datos necesarios para importar la biblioteca"
        '
        'LibraryProgressLayoutControl
        '
        Me.LibraryProgressLayoutControl.Controls.Add(Me.ImportLibrarySimpleButton)
        Me.LibraryProgressLayoutControl.Controls.Add(Me.LibraryProgressGridControl)
        Me.LibraryProgressLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LibraryProgressLayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.LibraryProgressLayoutControl.Name = "LibraryProgressLayoutControl"
        Me.LibraryProgressLayoutControl.Root = Me.ImportProgressLayoutControlGroup
        Me.LibraryProgressLayoutControl.Size = New System.Drawing.Size(742, 372)
        Me.LibraryProgressLayoutControl.TabIndex = 0
        Me.LibraryProgressLayoutControl.Text = "LayoutControl1"
        '
        'ImportLibrarySimpleButton
        '
        Me.ImportLibrarySimpleButton.Location = New System.Drawing.Point(616, 338)
        Me.ImportLibrarySimpleButton.Name = "ImportLibrarySimpleButton"
        Me.ImportLibrarySimpleButton.Size = New System.Drawing.Size(114, 22)
        Me.ImportLibrarySimpleButton.StyleController = Me.LibraryProgressLayoutControl
        Me.ImportLibrarySimpleButton.TabIndex = 5
        Me.ImportLibrarySimpleButton.Text = "Importar"
        '
        'LibraryProgressGridControl
        '
        Me.LibraryProgressGridControl.Location = New System.Drawing.Point(12, 12)
        Me.LibraryProgressGridControl.MainView = Me.LibraryProgressGridView
        Me.LibraryProgressGridControl.Name = "LibraryProgressGridControl"
        Me.LibraryProgressGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.ImportRepositoryItemCheckEdit})
        Me.LibraryProgressGridControl.Size = New System.Drawing.Size(718, 322)
        Me.LibraryProgressGridControl.TabIndex = 4
        Me.LibraryProgressGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.LibraryProgressGridView})
        '
        'LibraryProgressGridView
        '
        Me.LibraryProgressGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ProgressGridColumn, Me.StageGridColumn, Me.MessageGridColumn, Me.DateTimeGridColumn})
        Me.LibraryProgressGridView.GridControl = Me.LibraryProgressGridControl
        Me.LibraryProgressGridView.Name = "LibraryProgressGridView"
        Me.LibraryProgressGridView.OptionsView.ShowGroupPanel = False
        '
        'ProgressGridColumn
        '
        Me.ProgressGridColumn.Caption = "Progress"
        Me.ProgressGridColumn.FieldName = "Step"
        Me.ProgressGridColumn.Name = "ProgressGridColumn"
        Me.ProgressGridColumn.OptionsColumn.AllowEdit = False
        Me.ProgressGridColumn.OptionsColumn.AllowFocus = False
        Me.ProgressGridColumn.OptionsColumn.ReadOnly = True
        Me.ProgressGridColumn.Visible = True
        Me.ProgressGridColumn.VisibleIndex = 0
        '
        'StageGridColumn
        '
        Me.StageGridColumn.Caption = "Stage"
        Me.StageGridColumn.FieldName = "StepDescription"
        Me.StageGridColumn.Name = "StageGridColumn"
        Me.StageGridColumn.OptionsColumn.AllowEdit = False
        Me.StageGridColumn.OptionsColumn.AllowFocus = False
        Me.StageGridColumn.OptionsColumn.ReadOnly = True
        Me.StageGridColumn.Visible = True
        Me.StageGridColumn.VisibleIndex = 1
        '
        'MessageGridColumn
        '
        Me.MessageGridColumn.Caption = "Message"
        Me.MessageGridColumn.FieldName = "StepMessage"
        Me.MessageGridColumn.Name = "MessageGridColumn"
        Me.MessageGridColumn.OptionsColumn.AllowEdit = False
        Me.MessageGridColumn.OptionsColumn.AllowFocus = False
        Me.MessageGridColumn.OptionsColumn.ReadOnly = True
        Me.MessageGridColumn.Visible = True
        Me.MessageGridColumn.VisibleIndex = 2
        '
        'DateTimeGridColumn
        '
        Me.DateTimeGridColumn.Caption = "DateTime"
        Me.DateTimeGridColumn.ColumnEdit = Me.ImportRepositoryItemCheckEdit
        Me.DateTimeGridColumn.FieldName = "StepResult"
        Me.DateTimeGridColumn.Name = "DateTimeGridColumn"
        Me.DateTimeGridColumn.OptionsColumn.AllowEdit = False
        Me.DateTimeGridColumn.OptionsColumn.AllowFocus = False
        Me.DateTimeGridColumn.OptionsColumn.ReadOnly = True
        Me.DateTimeGridColumn.Visible = True
        Me.DateTimeGridColumn.VisibleIndex = 3
        '
        'ImportRepositoryItemCheckEdit
        '
        Me.ImportRepositoryItemCheckEdit.AutoHeight = False
        Me.ImportRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.ImportRepositoryItemCheckEdit.Name = "ImportRepositoryItemCheckEdit"
        Me.ImportRepositoryItemCheckEdit.PictureChecked = My.Resources.MyImages.PaysRepresentative16
        Me.ImportRepositoryItemCheckEdit.PictureGrayed = My.Resources.MyImages.ProviderMOMIntegration16
        Me.ImportRepositoryItemCheckEdit.PictureUnchecked = My.Resources.MyImages.State16
        '
        'ImportProgressLayoutControlGroup
        '
        Me.ImportProgressLayoutControlGroup.CustomizationFormText = "ImportProgressLayoutControlGroup"
        Me.ImportProgressLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.ImportProgressLayoutControlGroup.GroupBordersVisible = False
        Me.ImportProgressLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ImportLayoutControlItem2, Me.ImportLayoutControlItem1, Me.ImportEmptySpaceItem})
        Me.ImportProgressLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.ImportProgressLayoutControlGroup.Name = "ImportProgressLayoutControlGroup"
        Me.ImportProgressLayoutControlGroup.Size = New System.Drawing.Size(742, 372)
        Me.ImportProgressLayoutControlGroup.Text = "ImportProgressLayoutControlGroup"
        Me.ImportProgressLayoutControlGroup.TextVisible = False
        '
        'ImportLayoutControlItem2
        '
        Me.ImportLayoutControlItem2.Control = Me.LibraryProgressGridControl
        Me.ImportLayoutControlItem2.CustomizationFormText = "ImportLayoutControlItem2"
        Me.ImportLayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.ImportLayoutControlItem2.Name = "ImportLayoutControlItem2"
        Me.ImportLayoutControlItem2.Size = New System.Drawing.Size(722, 326)
        Me.ImportLayoutControlItem2.Text = "ImportLayoutControlItem2"
        Me.ImportLayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.ImportLayoutControlItem2.TextToControlDistance = 0
        Me.ImportLayoutControlItem2.TextVisible = False
        '
        'ImportLayoutControlItem1
        '
        Me.ImportLayoutControlItem1.Control = Me.ImportLibrarySimpleButton
        Me.ImportLayoutControlItem1.CustomizationFormText = "ImportLayoutControlItem1"
        Me.ImportLayoutControlItem1.Location = New System.Drawing.Point(604, 326)
        Me.ImportLayoutControlItem1.Name = "ImportLayoutControlItem1"
        Me.ImportLayoutControlItem1.Size = New System.Drawing.Size(118, 26)
        Me.ImportLayoutControlItem1.Text = "ImportLayoutControlItem1"
        Me.ImportLayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.ImportLayoutControlItem1.TextToControlDistance = 0
        Me.ImportLayoutControlItem1.TextVisible = False
        '
        'ImportEmptySpaceItem
        '
        Me.ImportEmptySpaceItem.AllowHotTrack = False
        Me.ImportEmptySpaceItem.CustomizationFormText = "ImportEmptySpaceItem"
        Me.ImportEmptySpaceItem.Location = New System.Drawing.Point(0, 326)
        Me.ImportEmptySpaceItem.Name = "ImportEmptySpaceItem"
        Me.ImportEmptySpaceItem.Size = New System.Drawing.Size(604, 26)
        Me.ImportEmptySpaceItem.Text = "ImportEmptySpaceItem"
        Me.ImportEmptySpaceItem.TextSize = New System.Drawing.Size(0, 0)
        ' 
        'CC130010
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(774, 544)
        Me.Controls.Add(Me.ImportLibraryWizardControl)
        Me.Name = "CC130010"
        Me.Text = "Indique aqui los datos necesarios para importar la biblioteca"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Controls.SetChildIndex(Me.StatusMinetraXtraStatusBar, 0)
        Me.Controls.SetChildIndex(Me.ImportLibraryWizardControl, 0)
        CType(Me.ImportLibraryWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportLibraryWizardControl.ResumeLayout(False)
        Me.ListControlItemsWizardPage.ResumeLayout(False)
        CType(Me.ListControlItemsLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListControlItemsLayoutControl.ResumeLayout(False)
        CType(Me.ListControlItemsListBoxControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListControlItemsLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LibraryDescriptionLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListControlLibraryLicenseInfoWizardPage.ResumeLayout(False)
        CType(Me.ListControlLibraryLicenseInfoLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListControlLibraryLicenseInfoLayoutControl.ResumeLayout(False)
        CType(Me.ListControlLibraryLicenseInfoListBoxControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ListControlLicenseInfoWizardPageLayout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LicenseDescriptionrLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MasterDetailWizardPage.ResumeLayout(False)
        CType(Me.MasterDetailLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MasterDetailLayoutControl.ResumeLayout(False)
        CType(Me.MasterDetailGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdministrationGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DetailGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemMasterDetailGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportLibraryWizardPage.ResumeLayout(False)
        CType(Me.ImportLibraryWizardPageLayout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportLibraryWizardPageLayout.ResumeLayout(False)
        CType(Me.ImportLibraryWizardPageLayoutGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItemCreateProject, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProgressWizardPage.ResumeLayout(False)
        CType(Me.LibraryProgressLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LibraryProgressLayoutControl.ResumeLayout(False)
        CType(Me.LibraryProgressGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LibraryProgressGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportRepositoryItemCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportProgressLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportLayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportLayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImportEmptySpaceItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImportLibraryWizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents ListControlItemsWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents ListControlItemsLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ListControlItemsLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ListControlItemsListBoxControl As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LibraryDescriptionLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LibraryDescriptionLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ListControlLibraryLicenseInfoWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents MasterDetailWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ListControlLibraryLicenseInfoLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ListControlLicenseInfoWizardPageLayout As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ListControlLibraryLicenseInfoListBoxControl As DevExpress.XtraEditors.ListBoxControl
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LicenseDescriptionLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LicenseDescriptionrLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MasterDetailLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents MasterDetailGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents AdministrationGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents DetailGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItemMasterDetailGridView As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents IdGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DescriptionGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents EnabledGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ActiveGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImportLibraryWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents ImportLibraryWizardPageLayout As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ImportLibraryWizardPageLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents CreateProjectXtraUserControl As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl
    Friend WithEvents LayoutControlItemCreateProject As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProgressWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents LibraryProgressLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LibraryProgressGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents LibraryProgressGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ImportProgressLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ImportLayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProgressGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents StageGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents MessageGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DateTimeGridColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ImportRepositoryItemCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents ImportLibrarySimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImportLayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ImportEmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
End Class

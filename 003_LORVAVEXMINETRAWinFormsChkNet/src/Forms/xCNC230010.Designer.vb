Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC230010
    Inherits eBookGeneralRibbonForm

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
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC230010))
        Me.WizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.WizardPage1 = New DevExpress.XtraWizard.WizardPage()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ProjectCodeTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProjectNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.WizardPage2 = New DevExpress.XtraWizard.WizardPage()
        Me.uiClearButtonSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.uiTestButtonSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ClearButton = New DevExpress.XtraEditors.SimpleButton()
        Me.CreateProjectXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl()
        Me.WizardPage5 = New DevExpress.XtraWizard.WizardPage()
        Me.DownloadSatellitesXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.DownloadSatellitesXtraUserControl()
        Me.WizardPage6 = New DevExpress.XtraWizard.WizardPage()
        Me.BasicCreateAdminUserUserControl1 = New LORVAVEX.MINETRA.WinForms.ABCP.Controls.BasicCreateAdminUserUserControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl.SuspendLayout()
        Me.WizardPage1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.ProjectCodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProjectNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPage2.SuspendLayout()
        Me.WizardPage5.SuspendLayout()
        Me.WizardPage6.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(782, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.WizardControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Site Administration1-1618.ico.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "default_settings.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Users_Group.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Shut_Down.ico")
        '
        'WizardControl
        '
        Me.WizardControl.Controls.Add(Me.WelcomeWizardPage1)
        Me.WizardControl.Controls.Add(Me.WizardPage1)
        Me.WizardControl.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl.Controls.Add(Me.WizardPage2)
        Me.WizardControl.Controls.Add(Me.WizardPage5)
        Me.WizardControl.Controls.Add(Me.WizardPage6)
        Me.WizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl.FinishText = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.FinishText
        Me.WizardControl.HeaderImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.software_icon
        Me.WizardControl.HelpText = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.HelpText
        Me.WizardControl.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.CHK_WizardImage
        Me.WizardControl.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.WizardControl.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl.Name = "WizardControl"
        Me.WizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.WizardPage1, Me.WizardPage2, Me.WizardPage6, Me.WizardPage5, Me.CompletionWizardPage1})
        Me.WizardControl.PreviousText = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.PreviousText
        Me.WizardControl.ShowHeaderImage = True
        Me.WizardControl.Size = New System.Drawing.Size(782, 499)
        Me.WizardControl.Text = "Configurar la Base de Datos"
        Me.WizardControl.TitleImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.software_icon
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = resources.GetString("WelcomeWizardPage1.IntroductionText")
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.ProceedText = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.ProceedText
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(565, 366)
        Me.WelcomeWizardPage1.Text = "Asistente para la configuración Inicial del Proyecto..."
        '
        'WizardPage1
        '
        Me.WizardPage1.Controls.Add(Me.LayoutControl1)
        Me.WizardPage1.DescriptionText = "Introduzca el Nombre y Código del Proyecto para validar su existencia"
        Me.WizardPage1.Name = "WizardPage1"
        Me.WizardPage1.Size = New System.Drawing.Size(750, 354)
        Me.WizardPage1.Text = "Configuración del Proyecto"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ProjectCodeTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ProjectNameTextEdit)
        Me.LayoutControl1.Location = New System.Drawing.Point(129, 34)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(467, 123)
        Me.LayoutControl1.TabIndex = 1
        Me.LayoutControl1.Text = "uiValidInfoLayout"
        '
        'ProjectCodeTextEdit
        '
        Me.ProjectCodeTextEdit.Location = New System.Drawing.Point(147, 66)
        Me.ProjectCodeTextEdit.Name = "ProjectCodeTextEdit"
        Me.ProjectCodeTextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.ProjectCodeTextEdit.Properties.MaxLength = 4
        Me.ProjectCodeTextEdit.Size = New System.Drawing.Size(296, 20)
        Me.ProjectCodeTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem2.Text = "Código del Proyecto:"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "El código debe ser Un conjunto de 4 caracteres que especifica una identificación " &
    "corta para caracterizar al Proyecto."
        ToolTipTitleItem3.LeftIndent = 6
        ToolTipTitleItem3.Text = "Click para ayuda adicional..."
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        SuperToolTip1.Items.Add(ToolTipItem3)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem3)
        Me.ProjectCodeTextEdit.SuperTip = SuperToolTip1
        Me.ProjectCodeTextEdit.TabIndex = 5
        '
        'ProjectNameTextEdit
        '
        Me.ProjectNameTextEdit.Location = New System.Drawing.Point(147, 42)
        Me.ProjectNameTextEdit.Name = "ProjectNameTextEdit"
        Me.ProjectNameTextEdit.Properties.MaxLength = 50
        Me.ProjectNameTextEdit.Size = New System.Drawing.Size(296, 20)
        Me.ProjectNameTextEdit.StyleController = Me.LayoutControl1
        ToolTipTitleItem4.Text = "Configuración del Proyecto"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Digite el nombre del proyecto. Éste debe unívocamente caracterizar su contenido s" &
    "emántico."
        ToolTipTitleItem5.LeftIndent = 6
        ToolTipTitleItem5.Text = "Click para ayuda adicional..."
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        SuperToolTip2.Items.Add(ToolTipItem4)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem5)
        Me.ProjectNameTextEdit.SuperTip = SuperToolTip2
        Me.ProjectNameTextEdit.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup2})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(467, 123)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.CustomizationFormText = "Información Válida"
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.LayoutControlGroup2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(447, 103)
        Me.LayoutControlGroup2.Text = "Información Válida"
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.ProjectNameTextEdit
        Me.LayoutControlItem1.CustomizationFormText = "Nombre del Proyecto:"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(423, 24)
        Me.LayoutControlItem1.Text = "Nombre del Proyecto:"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(121, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Times New Roman", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.ProjectCodeTextEdit
        Me.LayoutControlItem2.CustomizationFormText = "Código del Proyecto:"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(423, 37)
        Me.LayoutControlItem2.Text = "Código del Proyecto:"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(121, 13)
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.AllowCancel = False
        Me.CompletionWizardPage1.FinishText = resources.GetString("CompletionWizardPage1.FinishText")
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.ProceedText = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resource.Finish
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(565, 366)
        Me.CompletionWizardPage1.Text = "Se han completado las selecciones necesarias"
        '
        'WizardPage2
        '
        Me.WizardPage2.Controls.Add(Me.uiClearButtonSimpleButton)
        Me.WizardPage2.Controls.Add(Me.uiTestButtonSimpleButton)
        Me.WizardPage2.Controls.Add(Me.ClearButton)
        Me.WizardPage2.Controls.Add(Me.CreateProjectXtraUserControl1)
        Me.WizardPage2.DescriptionText = "Ejecute el ProcessBar para Crear La Base de Datos del Proyecto..."
        Me.WizardPage2.Name = "WizardPage2"
        Me.WizardPage2.Size = New System.Drawing.Size(750, 354)
        Me.WizardPage2.Text = "Creación de la Base de Datos del Proyecto"
        '
        'uiClearButtonSimpleButton
        '
        Me.uiClearButtonSimpleButton.Location = New System.Drawing.Point(484, 0)
        Me.uiClearButtonSimpleButton.Name = "uiClearButtonSimpleButton"
        Me.uiClearButtonSimpleButton.Size = New System.Drawing.Size(138, 23)
        Me.uiClearButtonSimpleButton.TabIndex = 3
        Me.uiClearButtonSimpleButton.Text = "SimpleButton3"
        '
        'uiTestButtonSimpleButton
        '
        Me.uiTestButtonSimpleButton.Location = New System.Drawing.Point(384, 0)
        Me.uiTestButtonSimpleButton.Name = "uiTestButtonSimpleButton"
        Me.uiTestButtonSimpleButton.Size = New System.Drawing.Size(94, 23)
        Me.uiTestButtonSimpleButton.TabIndex = 2
        Me.uiTestButtonSimpleButton.Text = "SimpleButton2"
        Me.uiTestButtonSimpleButton.Visible = False
        '
        'ClearButton
        '
        Me.ClearButton.ImageOptions.Image = CType(resources.GetObject("ClearButton.ImageOptions.Image"), System.Drawing.Image)
        Me.ClearButton.Location = New System.Drawing.Point(628, 2)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(24, 20)
        Me.ClearButton.TabIndex = 1
        '
        'CreateProjectXtraUserControl1
        '
        Me.CreateProjectXtraUserControl1.AllowSelectDatabaseCreation = True
        Me.CreateProjectXtraUserControl1.CreateDatabases = False
        Me.CreateProjectXtraUserControl1.LicenseInfo = Nothing
        Me.CreateProjectXtraUserControl1.LicenseServiceProxy = Nothing
        Me.CreateProjectXtraUserControl1.Location = New System.Drawing.Point(150, 32)
        Me.CreateProjectXtraUserControl1.Name = "CreateProjectXtraUserControl1"
        Me.CreateProjectXtraUserControl1.ProjectInfo = Nothing
        Me.CreateProjectXtraUserControl1.ReadOnly = True
        Me.CreateProjectXtraUserControl1.ShowProjectInfo = True
        Me.CreateProjectXtraUserControl1.Size = New System.Drawing.Size(472, 292)
        Me.CreateProjectXtraUserControl1.TabIndex = 0
        '
        'WizardPage5
        '
        Me.WizardPage5.AllowBack = False
        Me.WizardPage5.Controls.Add(Me.DownloadSatellitesXtraUserControl1)
        Me.WizardPage5.DescriptionText = "Se Descargarán los archivos del Satélite de la versión ACTUAL..."
        Me.WizardPage5.Name = "WizardPage5"
        Me.WizardPage5.Size = New System.Drawing.Size(750, 354)
        Me.WizardPage5.Text = "Verificación de actualizaciones del Satélite WELRAVIA"
        '
        'DownloadSatellitesXtraUserControl1
        '
        Me.DownloadSatellitesXtraUserControl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DownloadSatellitesXtraUserControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DownloadSatellitesXtraUserControl1.LicenseServiceProxy = Nothing
        Me.DownloadSatellitesXtraUserControl1.Location = New System.Drawing.Point(0, 0)
        Me.DownloadSatellitesXtraUserControl1.Name = "DownloadSatellitesXtraUserControl1"
        Me.DownloadSatellitesXtraUserControl1.Project = Nothing
        Me.DownloadSatellitesXtraUserControl1.Size = New System.Drawing.Size(750, 354)
        Me.DownloadSatellitesXtraUserControl1.TabIndex = 0
        '
        'WizardPage6
        '
        Me.WizardPage6.AllowBack = False
        Me.WizardPage6.AllowCancel = False
        Me.WizardPage6.Controls.Add(Me.BasicCreateAdminUserUserControl1)
        Me.WizardPage6.DescriptionText = "Esto le permitirá editar los items restringidos para usuarios sin privilegios de" &
    " acceso especial..."
        Me.WizardPage6.Name = "WizardPage6"
        Me.WizardPage6.Size = New System.Drawing.Size(750, 354)
        Me.WizardPage6.Text = "Configurando los privilegios para el  SiteAdmin..."
        '
        'BasicCreateAdminUserUserControl1
        '
        Me.BasicCreateAdminUserUserControl1.Location = New System.Drawing.Point(185, 33)
        Me.BasicCreateAdminUserUserControl1.Name = "BasicCreateAdminUserUserControl1"
        Me.BasicCreateAdminUserUserControl1.Size = New System.Drawing.Size(348, 207)
        Me.BasicCreateAdminUserUserControl1.TabIndex = 0
        '
        'xCNC230010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xCNC230010"
        Me.Text = "Creación de la Base de Datos del Proyecto..."
        Me.UrlDocumentation = "Creación_de_la_Base_de_Datos_del_Proyecto("
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl.ResumeLayout(False)
        Me.WizardPage1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.ProjectCodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProjectNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPage2.ResumeLayout(False)
        Me.WizardPage5.ResumeLayout(False)
        Me.WizardPage6.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents WizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents WizardPage1 As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents WizardPage2 As DevExpress.XtraWizard.WizardPage
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Public WithEvents ProjectCodeTextEdit As DevExpress.XtraEditors.TextEdit
    Public WithEvents ProjectNameTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlGroup2 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents CreateProjectXtraUserControl1 As Controls.CreateProjectXtraUserControl
    Friend WithEvents uiTestButtonSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ClearButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents WizardPage5 As DevExpress.XtraWizard.WizardPage
    Friend WithEvents DownloadSatellitesXtraUserControl1 As Controls.DownloadSatellitesXtraUserControl
    Friend WithEvents WizardPage6 As DevExpress.XtraWizard.WizardPage
    Friend WithEvents BasicCreateAdminUserUserControl1 As ABCP.Controls.BasicCreateAdminUserUserControl
    Friend WithEvents uiClearButtonSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace

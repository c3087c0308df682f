Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC260010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC260010))
        Me.RestoreDatabaseWizardControl = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.SelectDatabasesWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.RestoreProjectDatabaseXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Common.Controls.RestoreProjectDatabaseXtraUserControl()
        Me.SetLicenseWizardPage = New DevExpress.XtraWizard.CompletionWizardPage()
        Me.CreateDatabasesWizardPage = New DevExpress.XtraWizard.WizardPage()
        Me.CreateProjectXtraUserControl = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RestoreDatabaseWizardControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RestoreDatabaseWizardControl.SuspendLayout()
        Me.SelectDatabasesWizardPage.SuspendLayout()
        Me.CreateDatabasesWizardPage.SuspendLayout()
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
        Me.ClientPanel.Controls.Add(Me.RestoreDatabaseWizardControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "AuditParameter16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "ImportProcess16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Cumplimiento16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "PreGrupo16x16.png")
        '
        'RestoreDatabaseWizardControl
        '
        Me.RestoreDatabaseWizardControl.Controls.Add(Me.WelcomeWizardPage1)
        Me.RestoreDatabaseWizardControl.Controls.Add(Me.SelectDatabasesWizardPage)
        Me.RestoreDatabaseWizardControl.Controls.Add(Me.SetLicenseWizardPage)
        Me.RestoreDatabaseWizardControl.Controls.Add(Me.CreateDatabasesWizardPage)
        Me.RestoreDatabaseWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RestoreDatabaseWizardControl.FinishText = "&Concluir"
        Me.RestoreDatabaseWizardControl.HelpText = "Ayuda"
        Me.RestoreDatabaseWizardControl.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Auditoria32x32
        Me.RestoreDatabaseWizardControl.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.RestoreDatabaseWizardControl.Location = New System.Drawing.Point(0, 0)
        Me.RestoreDatabaseWizardControl.Name = "RestoreDatabaseWizardControl"
        Me.RestoreDatabaseWizardControl.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.SelectDatabasesWizardPage, Me.CreateDatabasesWizardPage, Me.SetLicenseWizardPage})
        Me.RestoreDatabaseWizardControl.Size = New System.Drawing.Size(782, 499)
        Me.RestoreDatabaseWizardControl.Text = "Configurar Base de Datos"
        Me.RestoreDatabaseWizardControl.TitleImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Auditoria_24x24
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = "Bienvenido al Asistente para configuración de base de datos"
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.ProceedText = "Haga clic en el botón Siguiente para continuar con la configuración de su base d" &
    "e datos"
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(565, 366)
        Me.WelcomeWizardPage1.Text = "Asistente para la configuración de la base de datos "
        '
        'SelectDatabasesWizardPage
        '
        Me.SelectDatabasesWizardPage.Controls.Add(Me.RestoreProjectDatabaseXtraUserControl1)
        Me.SelectDatabasesWizardPage.DescriptionText = "Seleccionar los archivos de copia de seguridad a recuperar para configurar la bas" &
    "e de datos"
        Me.SelectDatabasesWizardPage.Name = "SelectDatabasesWizardPage"
        Me.SelectDatabasesWizardPage.Size = New System.Drawing.Size(750, 354)
        Me.SelectDatabasesWizardPage.Text = "Configuración de Base de Datos"
        '
        'RestoreProjectDatabaseXtraUserControl1
        '
        Me.RestoreProjectDatabaseXtraUserControl1.Location = New System.Drawing.Point(19, 17)
        Me.RestoreProjectDatabaseXtraUserControl1.Name = "RestoreProjectDatabaseXtraUserControl1"
        Me.RestoreProjectDatabaseXtraUserControl1.Size = New System.Drawing.Size(711, 214)
        Me.RestoreProjectDatabaseXtraUserControl1.TabIndex = 0
        '
        'SetLicenseWizardPage
        '
        Me.SetLicenseWizardPage.FinishText = "¡La base de datos se ha configurado satisfactoriamente!"
        Me.SetLicenseWizardPage.Name = "SetLicenseWizardPage"
        Me.SetLicenseWizardPage.ProceedText = "Complete la asistente para la configuración de la base de datos"
        Me.SetLicenseWizardPage.Size = New System.Drawing.Size(565, 366)
        Me.SetLicenseWizardPage.Text = "Proceso Concluido"
        '
        'CreateDatabasesWizardPage
        '
        Me.CreateDatabasesWizardPage.Controls.Add(Me.CreateProjectXtraUserControl)
        Me.CreateDatabasesWizardPage.DescriptionText = "Confirme los datos del proyecto"
        Me.CreateDatabasesWizardPage.Name = "CreateDatabasesWizardPage"
        Me.CreateDatabasesWizardPage.Size = New System.Drawing.Size(750, 354)
        Me.CreateDatabasesWizardPage.Text = "Configurar la Conexión con el Servidor SQL Sever"
        '
        'CreateProjectXtraUserControl
        '
        Me.CreateProjectXtraUserControl.AllowSelectDatabaseCreation = True
        Me.CreateProjectXtraUserControl.CreateDatabases = False
        Me.CreateProjectXtraUserControl.LicenseInfo = Nothing
        Me.CreateProjectXtraUserControl.LicenseServiceProxy = Nothing
        Me.CreateProjectXtraUserControl.Location = New System.Drawing.Point(142, 3)
        Me.CreateProjectXtraUserControl.Name = "CreateProjectXtraUserControl"
        Me.CreateProjectXtraUserControl.ProjectInfo = Nothing
        Me.CreateProjectXtraUserControl.ReadOnly = False
        Me.CreateProjectXtraUserControl.ShowProjectInfo = True
        Me.CreateProjectXtraUserControl.Size = New System.Drawing.Size(467, 334)
        Me.CreateProjectXtraUserControl.TabIndex = 0
        '
        'xCNC260010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "Configurar Bases de Datos"
        Me.Text = "Configurar Base de Datos"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RestoreDatabaseWizardControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RestoreDatabaseWizardControl.ResumeLayout(False)
        Me.SelectDatabasesWizardPage.ResumeLayout(False)
        Me.CreateDatabasesWizardPage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RestoreDatabaseWizardControl As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents SelectDatabasesWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents SetLicenseWizardPage As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents RestoreProjectDatabaseXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Common.Controls.RestoreProjectDatabaseXtraUserControl
    Friend WithEvents CreateDatabasesWizardPage As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CreateProjectXtraUserControl As Controls.CreateProjectXtraUserControl
End Class
End Namespace

Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC150010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC150010))
        Me.WizardControl1 = New DevExpress.XtraWizard.WizardControl()
        Me.WelcomeWizardPage1 = New DevExpress.XtraWizard.WelcomeWizardPage()
        Me.wzpValidacion = New DevExpress.XtraWizard.WizardPage()
        Me.SecurityCodeXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.SecurityCodeXtraUserControl()
        Me.CompletionWizardPage1 = New DevExpress.XtraWizard.CompletionWizardPage()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardControl1.SuspendLayout()
        Me.wzpValidacion.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.ExpandCollapseItem.Name = ""
        Me.RibbonControl.Size = New System.Drawing.Size(782, 49)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.WizardControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 499)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "btUndo.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "btDelete.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "btPrint.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "btEdit.png")
        '
        'WizardControl1
        '
        Me.WizardControl1.Controls.Add(Me.WelcomeWizardPage1)
        Me.WizardControl1.Controls.Add(Me.wzpValidacion)
        Me.WizardControl1.Controls.Add(Me.CompletionWizardPage1)
        Me.WizardControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WizardControl1.FinishText = "&Finalizar"
        Me.WizardControl1.HeaderImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.SAT_Portada
        Me.WizardControl1.HelpText = "Ayuda"
        Me.WizardControl1.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Fondo_Derecho
        Me.WizardControl1.ImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.WizardControl1.Location = New System.Drawing.Point(0, 0)
        Me.WizardControl1.Name = "WizardControl1"
        Me.WizardControl1.Pages.AddRange(New DevExpress.XtraWizard.BaseWizardPage() {Me.WelcomeWizardPage1, Me.wzpValidacion, Me.CompletionWizardPage1})
        Me.WizardControl1.Size = New System.Drawing.Size(782, 499)
        Me.WizardControl1.Text = "Bienvenido al asistente para la generación del certificado de activación"
        Me.WizardControl1.TitleImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.SAT_Portada
        '
        'WelcomeWizardPage1
        '
        Me.WelcomeWizardPage1.IntroductionText = resources.GetString("WelcomeWizardPage1.IntroductionText")
        Me.WelcomeWizardPage1.Name = "WelcomeWizardPage1"
        Me.WelcomeWizardPage1.ProceedText = "Presione el botón de avanzar para continuar."
        Me.WelcomeWizardPage1.Size = New System.Drawing.Size(565, 366)
        Me.WelcomeWizardPage1.Text = " "
        '
        'wzpValidacion
        '
        Me.wzpValidacion.Controls.Add(Me.SecurityCodeXtraUserControl1)
        Me.wzpValidacion.DescriptionText = "Espere mientras el certificado digital es validado..."
        Me.wzpValidacion.Name = "wzpValidacion"
        Me.wzpValidacion.Size = New System.Drawing.Size(750, 354)
        Me.wzpValidacion.Text = "Validación del certificado digital"
        '
        'SecurityCodeXtraUserControl1
        '
        Me.SecurityCodeXtraUserControl1.LicenseInfo = Nothing
        Me.SecurityCodeXtraUserControl1.Location = New System.Drawing.Point(194, 58)
        Me.SecurityCodeXtraUserControl1.Name = "SecurityCodeXtraUserControl1"
        Me.SecurityCodeXtraUserControl1.Size = New System.Drawing.Size(350, 148)
        Me.SecurityCodeXtraUserControl1.TabIndex = 0
        '
        'CompletionWizardPage1
        '
        Me.CompletionWizardPage1.FinishText = "Presione el botón de Finalizar para continuar"
        Me.CompletionWizardPage1.Name = "CompletionWizardPage1"
        Me.CompletionWizardPage1.ProceedText = "El certificado de activación ha sido generado de forma exitosa."
        Me.CompletionWizardPage1.Size = New System.Drawing.Size(565, 366)
        Me.CompletionWizardPage1.Text = "Certificado generado"
        '
        'xCNC150010
        '
        Me.AllowGenericDocumentation = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "xCNC150010"
        Me.ShowInTaskbar = True
        Me.Text = "Generación del certificado de activación (advanced ones)"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WizardControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardControl1.ResumeLayout(False)
        Me.wzpValidacion.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardControl1 As DevExpress.XtraWizard.WizardControl
    Friend WithEvents WelcomeWizardPage1 As DevExpress.XtraWizard.WelcomeWizardPage
    Friend WithEvents wzpValidacion As DevExpress.XtraWizard.WizardPage
    Friend WithEvents CompletionWizardPage1 As DevExpress.XtraWizard.CompletionWizardPage
    Friend WithEvents SecurityCodeXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.SecurityCodeXtraUserControl
End Class
End Namespace

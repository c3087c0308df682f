Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC250010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Descartar invalidaciones de formulario para limpiar la lista de componentes.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC250010))
        Dim Ls As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl
        Me.InstructionsLabelControl = New DevExpress.XtraEditors.LabelControl
        Me.RadioGroup1 = New DevExpress.XtraEditors.RadioGroup
        Me.CancelSimpleButton = New DevExpress.XtraEditors.SimpleButton
        Me.AcceptSimpleButton = New DevExpress.XtraEditors.SimpleButton
        Me.ValidateSatelliteSerialKeyXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(649, 49)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ValidateSatelliteSerialKeyXtraUserControl1)
        Me.ClientPanel.Controls.Add(Me.CancelSimpleButton)
        Me.ClientPanel.Controls.Add(Me.AcceptSimpleButton)
        Me.ClientPanel.Controls.Add(Me.RadioGroup1)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(649, 258)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Task Blank (16x16).png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Task Complete.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "SQL Server (16x16).png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Web Cancel Alt.png")
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.Color.White
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.Controls.Add(Me.InstructionsLabelControl)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(649, 66)
        Me.PanelControl1.TabIndex = 0
        '
        'InstructionsLabelControl
        '
        Me.InstructionsLabelControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InstructionsLabelControl.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.InstructionsLabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.InstructionsLabelControl.Location = New System.Drawing.Point(13, 16)
        Me.InstructionsLabelControl.Name = "InstructionsLabelControl"
        Me.InstructionsLabelControl.Size = New System.Drawing.Size(624, 48)
        Me.InstructionsLabelControl.TabIndex = 0
        Me.InstructionsLabelControl.Text = resources.GetString("InstructionsLabelControl.Text")
        '
        'RadioGroup1
        '
        Me.RadioGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RadioGroup1.Location = New System.Drawing.Point(71, 89)
        Me.RadioGroup1.MenuManager = Me.RibbonControl
        Me.RadioGroup1.Name = "RadioGroup1"
        Me.RadioGroup1.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, " Yo no soy usuario del Contador Rápido. Deseo iniciar un período demo."), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, " Yo soy usuario del Contador Rápido y deseo validar mi licencia.")})
        Me.RadioGroup1.Size = New System.Drawing.Size(501, 67)
        Me.RadioGroup1.TabIndex = 1
        '
        'CancelSimpleButton
        '
        Me.CancelSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelSimpleButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelSimpleButton.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.WebCancelAlt
        Me.CancelSimpleButton.Location = New System.Drawing.Point(553, 222)
        Me.CancelSimpleButton.Name = "CancelSimpleButton"
        Me.CancelSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelSimpleButton.TabIndex = 25
        Me.CancelSimpleButton.Text = "Cancelar"
        '
        'AcceptSimpleButton
        '
        Me.AcceptSimpleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcceptSimpleButton.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.TaskComplete
        Me.AcceptSimpleButton.Location = New System.Drawing.Point(472, 222)
        Me.AcceptSimpleButton.Name = "AcceptSimpleButton"
        Me.AcceptSimpleButton.Size = New System.Drawing.Size(75, 23)
        Me.AcceptSimpleButton.TabIndex = 24
        Me.AcceptSimpleButton.Text = "Aceptar"
        '
        'ValidateSatelliteSerialKeyXtraUserControl1
        '
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Enabled = False
        Me.ValidateSatelliteSerialKeyXtraUserControl1.ExpirationDate = New Date(CType(0, Long))
        Me.ValidateSatelliteSerialKeyXtraUserControl1.IsValid = False
        Ls.ActiveService = CType(1, LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService)

        Me.ValidateSatelliteSerialKeyXtraUserControl1.LicenseServiceProxy = Ls
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Location = New System.Drawing.Point(110, 158)
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Name = "ValidateSatelliteSerialKeyXtraUserControl1"
        Me.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = "ContadorRapido"
        Me.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = "ChK_NET"
        Me.ValidateSatelliteSerialKeyXtraUserControl1.SerialKey = String.Empty
        Me.ValidateSatelliteSerialKeyXtraUserControl1.Size = New System.Drawing.Size(301, 55)
        Me.ValidateSatelliteSerialKeyXtraUserControl1.TabIndex = 26
        '
        'xCNC250010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.CancelSimpleButton
        Me.ClientSize = New System.Drawing.Size(649, 338)
        Me.Name = "xCNC250010"
        Me.Text = "Carga de Periodos Contables"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.RadioGroup1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Public WithEvents RadioGroup1 As DevExpress.XtraEditors.RadioGroup
    Public WithEvents CancelSimpleButton As DevExpress.XtraEditors.SimpleButton
    Public WithEvents AcceptSimpleButton As DevExpress.XtraEditors.SimpleButton
    Public WithEvents ValidateSatelliteSerialKeyXtraUserControl1 As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl
    Public WithEvents InstructionsLabelControl As DevExpress.XtraEditors.LabelControl

End Class
End Namespace

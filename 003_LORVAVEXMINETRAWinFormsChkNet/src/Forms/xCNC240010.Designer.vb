Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC240010
    Inherits DevExpress.XtraEditors.XtraForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ldhpsoLicenseServicesProxy As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
        Me.btnRegisterKey = New DevExpress.XtraEditors.SimpleButton
        Me.btnCloseCommand = New DevExpress.XtraEditors.SimpleButton
        Me.lblProgramCode = New DevExpress.XtraEditors.LabelControl
        Me.ErrorProvider = New DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider(Me.components)
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl
        Me.ValidateSatelliteSerialKeyXtraUserControl = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnRegisterKey
        '
        Me.btnRegisterKey.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRegisterKey.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.ApplyToolStripButton_Image
        Me.btnRegisterKey.Location = New System.Drawing.Point(151, 78)
        Me.btnRegisterKey.Name = "btnRegisterKey"
        Me.btnRegisterKey.Size = New System.Drawing.Size(75, 23)
        Me.btnRegisterKey.TabIndex = 16
        Me.btnRegisterKey.Text = "&Registrar"
        '
        'btnCloseCommand
        '
        Me.btnCloseCommand.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseCommand.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCloseCommand.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Cerrar
        Me.btnCloseCommand.Location = New System.Drawing.Point(232, 78)
        Me.btnCloseCommand.Name = "btnCloseCommand"
        Me.btnCloseCommand.Size = New System.Drawing.Size(75, 23)
        Me.btnCloseCommand.TabIndex = 17
        Me.btnCloseCommand.Text = "&Cerrar"
        '
        'lblProgramCode
        '
        Me.lblProgramCode.Appearance.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblProgramCode.Location = New System.Drawing.Point(117, 4)
        Me.lblProgramCode.Name = "lblProgramCode"
        Me.lblProgramCode.Size = New System.Drawing.Size(76, 13)
        Me.lblProgramCode.TabIndex = 18
        Me.lblProgramCode.Text = "WINFORMS"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'LabelControl1
        '
        Me.LabelControl1.Location = New System.Drawing.Point(13, 4)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(100, 13)
        Me.LabelControl1.TabIndex = 19
        Me.LabelControl1.Text = "Program Code:"
        '
        'ValidateSatelliteSerialKeyXtraUserControl
        '
        Me.ValidateSatelliteSerialKeyXtraUserControl.ExpirationDate = New Date(CType(0, Long))
        Me.ValidateSatelliteSerialKeyXtraUserControl.IsValid = False
        ldhpsoLicenseServicesProxy.ActiveService = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy.eActiveService.AdeptoSerialKey
        Me.ValidateSatelliteSerialKeyXtraUserControl.LicenseServiceProxy = ldhpsoLicenseServicesProxy
        Me.ValidateSatelliteSerialKeyXtraUserControl.Location = New System.Drawing.Point(9, 16)
        Me.ValidateSatelliteSerialKeyXtraUserControl.Name = "ValidateSatelliteSerialKeyXtraUserControl"
        Me.ValidateSatelliteSerialKeyXtraUserControl.ProductUrl = Nothing
        Me.ValidateSatelliteSerialKeyXtraUserControl.ProgramCode = Nothing
        Me.ValidateSatelliteSerialKeyXtraUserControl.SerialKey = String.Empty
        Me.ValidateSatelliteSerialKeyXtraUserControl.Size = New System.Drawing.Size(301, 55)
        Me.ValidateSatelliteSerialKeyXtraUserControl.TabIndex = 20
        '
        'xCNC240010
        '
        Me.AcceptButton = Me.btnRegisterKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCloseCommand
        Me.ClientSize = New System.Drawing.Size(318, 109)
        Me.Controls.Add(Me.ValidateSatelliteSerialKeyXtraUserControl)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.lblProgramCode)
        Me.Controls.Add(Me.btnCloseCommand)
        Me.Controls.Add(Me.btnRegisterKey)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "xCNC240010"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registrar Código de Producto"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnRegisterKey As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCloseCommand As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblProgramCode As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ErrorProvider As DevExpress.XtraEditors.DXErrorProvider.DXErrorProvider
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ValidateSatelliteSerialKeyXtraUserControl As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateSatelliteSerialKeyXtraUserControl
End Class
End Namespace

Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ValidateLicenseXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.TextEdit1 = New DevExpress.XtraEditors.TextEdit()
        Me.lblLicenceStatus = New DevExpress.XtraEditors.LabelControl()
        Me.lblConnectionStatusInfo = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imgValid
        '
        Me.PictureEdit1.EditValue = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Ok
        Me.PictureEdit1.Location = New System.Drawing.Point(346, 31)
        Me.PictureEdit1.Name = "imgValid"
        Me.PictureEdit1.Properties.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.PictureEdit1.Properties.Appearance.Options.UseBackColor = True
        Me.PictureEdit1.Size = New System.Drawing.Size(26, 23)
        Me.PictureEdit1.TabIndex = 9
        Me.PictureEdit1.Visible = False
        '
        'txtLicenceNo
        '
        Me.TextEdit1.Location = New System.Drawing.Point(86, 31)
        Me.TextEdit1.Name = "txtLicenceNo"
        Me.TextEdit1.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TextEdit1.Properties.Mask.EditMask = "[A-Z]{9}-[A-Z]{9}"
        Me.TextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx
        Me.TextEdit1.Properties.MaxLength = 19
        Me.TextEdit1.Size = New System.Drawing.Size(254, 20)
        Me.TextEdit1.TabIndex = 8
        '
        'lblLicenceStatus
        '
        Me.lblLicenceStatus.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        Me.lblLicenceStatus.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
        Me.lblLicenceStatus.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblLicenceStatus.Location = New System.Drawing.Point(86, 57)
        Me.lblLicenceStatus.Name = "lblLicenceStatus"
        Me.lblLicenceStatus.Size = New System.Drawing.Size(254, 41)
        Me.lblLicenceStatus.TabIndex = 10
        Me.lblLicenceStatus.Text = "Licence Status"
        '
        'lblConnectionStatusInfo
        '
        Me.lblConnectionStatusInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblConnectionStatusInfo.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
        Me.lblConnectionStatusInfo.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblConnectionStatusInfo.Location = New System.Drawing.Point(56, 3)
        Me.lblConnectionStatusInfo.Name = "lblConnectionStatusInfo"
        Me.lblConnectionStatusInfo.Size = New System.Drawing.Size(316, 22)
        Me.lblConnectionStatusInfo.TabIndex = 11
        Me.lblConnectionStatusInfo.Text = "ConnectionStatusInfo"
        '
        'lblLicenceNo
        '
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl1.Appearance.ForeColor = System.Drawing.Color.Red
        Me.LabelControl1.Location = New System.Drawing.Point(32, 34)
        Me.LabelControl1.Name = "lblLicenceNo"
        Me.LabelControl1.Size = New System.Drawing.Size(48, 13)
        Me.LabelControl1.TabIndex = 12
        Me.LabelControl1.Text = "Licencia:"
        '
        'ValidateLicenseXtraUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.lblLicenceStatus)
        Me.Controls.Add(Me.TextEdit1)
        Me.Controls.Add(Me.PictureEdit1)
        Me.Controls.Add(Me.lblConnectionStatusInfo)
        Me.Name = "ValidateLicenseXtraUserControl"
        Me.Size = New System.Drawing.Size(409, 98)
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TextEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents TextEdit1 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lblLicenceStatus As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblConnectionStatusInfo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl

End Class
End Namespace

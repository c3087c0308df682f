Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC140010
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
        Me.components = New System.ComponentModel.Container()
        Dim CLS_LicenseServiceProxy1 As CLS_LicenseServiceProxy = New CLS_LicenseServiceProxy()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC140010))
        Me.ValidateLicenseXtraUserControl1 = New Global.LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateLicenseXtraUserControl()
        Me.PictureEdit1 = New DevExpress.XtraEditors.PictureEdit()
        Me.btnAceptar = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.ProxyLinkLabel = New System.Windows.Forms.LinkLabel()
        Me.cmdContact = New DevExpress.XtraEditors.LabelControl()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(577, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.SimpleButton2)
        Me.ClientPanel.Controls.Add(Me.SimpleButton1)
        Me.ClientPanel.Controls.Add(Me.cmdContact)
        Me.ClientPanel.Controls.Add(Me.ProxyLinkLabel)
        Me.ClientPanel.Controls.Add(Me.LabelControl2)
        Me.ClientPanel.Controls.Add(Me.btnCancelar)
        Me.ClientPanel.Controls.Add(Me.btnAceptar)
        Me.ClientPanel.Controls.Add(Me.PictureEdit1)
        Me.ClientPanel.Controls.Add(Me.ValidateLicenseXtraUserControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(577, 261)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Bar.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Cancel.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "yes.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Save.gif")
        '
        'ValidateLicenseXtraUserControl1
        '
        Me.ValidateLicenseXtraUserControl1.ErrorMessage = "Los controles de licencia no se han cargado ó la licencia suministrada presenta " &
    "inconsistencias"
        Me.ValidateLicenseXtraUserControl1.IsValid = False
        Me.ValidateLicenseXtraUserControl1.LicenseInfo = Nothing
        CLS_LicenseServiceProxy1.ActiveService = CLS_LicenseServiceProxy.eActiveService.NetTcpBinding
        CLS_LicenseServiceProxy1.Proxy = Nothing
        Me.ValidateLicenseXtraUserControl1.LicenseServiceProxy = CLS_LicenseServiceProxy1
        Me.ValidateLicenseXtraUserControl1.Location = New System.Drawing.Point(84, 109)
        Me.ValidateLicenseXtraUserControl1.Name = "ValidateLicenseXtraUserControl1"
        Me.ValidateLicenseXtraUserControl1.Proxy = Nothing
        Me.ValidateLicenseXtraUserControl1.Size = New System.Drawing.Size(409, 98)
        Me.ValidateLicenseXtraUserControl1.TabIndex = 0
        '
        'PictureEdit1
        '
        Me.PictureEdit1.BackgroundImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Jellyfish
        Me.PictureEdit1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureEdit1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureEdit1.EditValue = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Jellyfish
        Me.PictureEdit1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureEdit1.Location = New System.Drawing.Point(0, 0)
        Me.PictureEdit1.MenuManager = Me.RibbonControl
        Me.PictureEdit1.Name = "PictureEdit1"
        Me.PictureEdit1.Properties.PictureStoreMode = DevExpress.XtraEditors.Controls.PictureStoreMode.Image
        Me.PictureEdit1.Properties.ReadOnly = True
        Me.PictureEdit1.Properties.ShowMenu = False
        Me.PictureEdit1.Properties.SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Stretch
        Me.PictureEdit1.Size = New System.Drawing.Size(577, 75)
        Me.PictureEdit1.TabIndex = 1
        '
        'btnAceptar
        '
        Me.btnAceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAceptar.ImageOptions.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Save
        Me.btnAceptar.Location = New System.Drawing.Point(391, 225)
        Me.btnAceptar.Name = "btnAceptar"
        Me.btnAceptar.Size = New System.Drawing.Size(75, 23)
        Me.btnAceptar.TabIndex = 2
        Me.btnAceptar.Text = "Aceptar"
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.ImageOptions.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(472, 225)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.Text = "Cancelar"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelControl2.Appearance.ForeColor = System.Drawing.Color.Red
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Appearance.Options.UseForeColor = True
        Me.LabelControl2.Location = New System.Drawing.Point(42, 90)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(252, 13)
        Me.LabelControl2.TabIndex = 4
        Me.LabelControl2.Text = "Información de Licencia anual otorgada a este equipo:"
        '
        'ProxyLinkLabel
        '
        Me.ProxyLinkLabel.AutoSize = True
        Me.ProxyLinkLabel.Location = New System.Drawing.Point(172, 194)
        Me.ProxyLinkLabel.Name = "ProxyLinkLabel"
        Me.ProxyLinkLabel.Size = New System.Drawing.Size(200, 13)
        Me.ProxyLinkLabel.TabIndex = 5
        Me.ProxyLinkLabel.TabStop = True
        Me.ProxyLinkLabel.Text = "Cliquee aquí para configurar el proxy"
        '
        'cmdContact
        '
        Me.cmdContact.Location = New System.Drawing.Point(306, 90)
        Me.cmdContact.Name = "cmdContact"
        Me.cmdContact.Size = New System.Drawing.Size(82, 13)
        Me.cmdContact.TabIndex = 6
        Me.cmdContact.Text = "cmdContact"
        '
        'SimpleButton1
        '
        Me.SimpleButton1.ImageOptions.ImageIndex = 0
        Me.SimpleButton1.ImageOptions.ImageList = Me.ImageCollection1
        Me.SimpleButton1.Location = New System.Drawing.Point(300, 222)
        Me.SimpleButton1.Name = "SimpleButton1"
        Me.SimpleButton1.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton1.TabIndex = 7
        Me.SimpleButton1.Text = "Ayuda"
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "Save.gif")
        Me.ImageCollection1.Images.SetKeyName(1, "help.ico")
        '
        'SimpleButton2
        '
        Me.SimpleButton2.ImageOptions.ImageIndex = 1
        Me.SimpleButton2.ImageOptions.ImageList = Me.ImageCollection1
        Me.SimpleButton2.Location = New System.Drawing.Point(219, 222)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton2.TabIndex = 8
        Me.SimpleButton2.Text = "Proxy"
        '
        'xCNC140010
        '
        Me.AcceptButton = Me.btnAceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(577, 341)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "xCNC140010"
        Me.Text = "Activar funcionalidad de licenciamiento"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureEdit1 As DevExpress.XtraEditors.PictureEdit
    Friend WithEvents ValidateLicenseXtraUserControl1 As Global.LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.ValidateLicenseXtraUserControl
    Friend WithEvents btnCancelar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAceptar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ProxyLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdContact As DevExpress.XtraEditors.LabelControl
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ImageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton

End Class
End Namespace

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC170010
    Inherits eBookGeneralRibbonForm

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
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC170010))
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.TBX_EMAIL = New DevExpress.XtraEditors.TextEdit()
        Me.TBX_CODIGOSEGURIDAD = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.txEnviarClave = New DevExpress.XtraEditors.SimpleButton()
        Me.txCancelar = New DevExpress.XtraEditors.SimpleButton()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.TBX_EMAIL.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TBX_CODIGOSEGURIDAD.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(385, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.txEnviarClave)
        Me.ClientPanel.Controls.Add(Me.txCancelar)
        Me.ClientPanel.Controls.Add(Me.LayoutControl2)
        Me.ClientPanel.Controls.Add(Me.LabelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(385, 149)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "key.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "undo_blue.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "cancel_red.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "accept.bmp")
        '
        'LabelControl1
        '
        Me.LabelControl1.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.LabelControl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Horizontal
        Me.LabelControl1.Location = New System.Drawing.Point(12, 15)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(366, 84)
        Me.LabelControl1.TabIndex = 0
        Me.LabelControl1.Text = "LabelControl1"
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.TBX_EMAIL)
        Me.LayoutControl2.Controls.Add(Me.TBX_CODIGOSEGURIDAD)
        Me.LayoutControl2.Location = New System.Drawing.Point(62, 69)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup1
        Me.LayoutControl2.Size = New System.Drawing.Size(401, 77)
        Me.LayoutControl2.TabIndex = 1
        Me.LayoutControl2.Text = "LayoutControl2"
        Me.LayoutControl2.Visible = False
        '
        'TBX_EMAIL
        '
        Me.TBX_EMAIL.Location = New System.Drawing.Point(126, 36)
        Me.TBX_EMAIL.MenuManager = Me.RibbonControl
        Me.TBX_EMAIL.Name = "TBX_EMAIL"
        Me.TBX_EMAIL.Properties.MaxLength = 50
        Me.TBX_EMAIL.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.TBX_EMAIL.Size = New System.Drawing.Size(263, 20)
        Me.TBX_EMAIL.StyleController = Me.LayoutControl2
        ToolTipTitleItem1.Text = "Índice Macroeconómico"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Escriba el índice macroeconómico"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "F6 - buscar"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipItem2)
        Me.TBX_EMAIL.SuperTip = SuperToolTip1
        Me.TBX_EMAIL.TabIndex = 5
        '
        'TBX_CODIGOSEGURIDAD
        '
        Me.TBX_CODIGOSEGURIDAD.Location = New System.Drawing.Point(126, 12)
        Me.TBX_CODIGOSEGURIDAD.MenuManager = Me.RibbonControl
        Me.TBX_CODIGOSEGURIDAD.Name = "TBX_CODIGOSEGURIDAD"
        Me.TBX_CODIGOSEGURIDAD.Properties.ReadOnly = True
        Me.TBX_CODIGOSEGURIDAD.Size = New System.Drawing.Size(263, 20)
        Me.TBX_CODIGOSEGURIDAD.StyleController = Me.LayoutControl2
        ToolTipTitleItem2.Text = "Grupo Asociado"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Ingrese el Grupo Asociado TMI "
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "F6 - buscar"
        SuperToolTip2.Items.Add(ToolTipTitleItem2)
        SuperToolTip2.Items.Add(ToolTipItem3)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipItem4)
        Me.TBX_CODIGOSEGURIDAD.SuperTip = SuperToolTip2
        Me.TBX_CODIGOSEGURIDAD.TabIndex = 4
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Layout Group"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "Layout Group"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(401, 77)
        Me.LayoutControlGroup1.Text = "Layout Group"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.TBX_CODIGOSEGURIDAD
        Me.LayoutControlItem1.CustomizationFormText = "Código de Seguridad"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(381, 24)
        Me.LayoutControlItem1.Text = "Código de Seguridad"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(110, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem2.Control = Me.TBX_EMAIL
        Me.LayoutControlItem2.CustomizationFormText = "Email*"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(381, 33)
        Me.LayoutControlItem2.Text = "Email*"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(110, 13)
        '
        'txEnviarClave
        '
        Me.txEnviarClave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txEnviarClave.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Archive_SetPassword
        Me.txEnviarClave.Location = New System.Drawing.Point(279, 104)
        Me.txEnviarClave.Name = "txEnviarClave"
        Me.txEnviarClave.Size = New System.Drawing.Size(75, 23)
        Me.txEnviarClave.TabIndex = 5
        Me.txEnviarClave.Text = "Enviar Clave"
        '
        'txCancelar
        '
        Me.txCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.txCancelar.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Archive_Close
        Me.txCancelar.Location = New System.Drawing.Point(198, 104)
        Me.txCancelar.Name = "txCancelar"
        Me.txCancelar.Size = New System.Drawing.Size(75, 23)
        Me.txCancelar.TabIndex = 4
        Me.txCancelar.Text = "Cancelar"
        '
        'xCNC170010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(385, 229)
        Me.Name = "xCNC170010"
        Me.Text = "Recuperar Clave de Acceso"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.TBX_EMAIL.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TBX_CODIGOSEGURIDAD.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControl2 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents TBX_CODIGOSEGURIDAD As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TBX_EMAIL As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txEnviarClave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txCancelar As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace

Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SecurityCodeXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.txtconfirmarContrasenha = New DevExpress.XtraEditors.TextEdit()
        Me.txtroña = New DevExpress.XtraEditors.TextEdit()
        Me.txtEmail = New DevExpress.XtraEditors.TextEdit()
        Me.txtCodigo = New DevExpress.XtraEditors.TextEdit()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.txtConfirmar = New DevExpress.XtraLayout.LayoutControlItem()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.txtroña2 = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.txtconfirmarContrasenha.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtroña.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtEmail.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtCodigo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtConfirmar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtroña2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.txtroña2)
        Me.LayoutControl1.Controls.Add(Me.txtconfirmarContrasenha)
        Me.LayoutControl1.Controls.Add(Me.txtroña)
        Me.LayoutControl1.Controls.Add(Me.txtEmail)
        Me.LayoutControl1.Controls.Add(Me.txtCodigo)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.HiddenItems.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.EmptySpaceItem2, Me.txtConfirmar})
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.Root
        Me.LayoutControl1.Size = New System.Drawing.Size(350, 106)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'txtconfirmarContrasenha
        '
        Me.txtconfirmarContrasenha.Location = New System.Drawing.Point(133, 84)
        Me.txtconfirmarContrasenha.Name = "txtconfirmarContrasenha"
        Me.txtconfirmarContrasenha.Properties.MaxLength = 50
        Me.txtconfirmarContrasenha.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtconfirmarContrasenha.Size = New System.Drawing.Size(205, 20)
        Me.txtconfirmarContrasenha.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "This field cannot be left empty!"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "The Confirmation E-mail must be exactly the same as the E-mail Address typed abo" &
    "ve."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Note: Being the only mandatory field into the application you must not forget the" &
    " typing of this information in order to obtain a License."
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.txtconfirmarContrasenha.SuperTip = SuperToolTip1
        Me.txtconfirmarContrasenha.TabIndex = 8
        '
        'txtroña
        '
        Me.txtroña.Location = New System.Drawing.Point(133, 84)
        Me.txtroña.Name = "txtroña"
        Me.txtroña.Properties.MaxLength = 50
        Me.txtroña.Size = New System.Drawing.Size(205, 20)
        Me.txtroña.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = "This field cannot be left empty!"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "The field indicates the password the user shall insert at the time he will login" &
    " into the application."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Note: Being the only mandatory field into the application you must not forget the" &
    " typing of this information in order to obtain a License."
        SuperToolTip2.Items.Add(ToolTipTitleItem5)
        SuperToolTip2.Items.Add(ToolTipItem4)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip2.Items.Add(ToolTipTitleItem6)
        Me.txtroña.SuperTip = SuperToolTip2
        Me.txtroña.TabIndex = 7
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(188, 60)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.Properties.Appearance.ForeColor = System.Drawing.Color.Black
        Me.txtEmail.Properties.Appearance.Options.UseFont = True
        Me.txtEmail.Properties.Appearance.Options.UseForeColor = True
        Me.txtEmail.Properties.MaxLength = 50
        Me.txtEmail.Size = New System.Drawing.Size(150, 20)
        Me.txtEmail.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "This field cannot be left empty!"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "This is an E-Mail Address. Should contain the ""@"" symbol and the domain at least." &
    ""
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Note: Being the only mandatory field into the application you must not forget the" &
    " typing of this information in order to obtain a License."
        SuperToolTip3.Items.Add(ToolTipTitleItem3)
        SuperToolTip3.Items.Add(ToolTipItem2)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem4)
        Me.txtEmail.SuperTip = SuperToolTip3
        Me.txtEmail.TabIndex = 5
        '
        'txtCodigo
        '
        Me.txtCodigo.Location = New System.Drawing.Point(188, 12)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.Properties.MaxLength = 50
        Me.txtCodigo.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCodigo.Size = New System.Drawing.Size(150, 20)
        Me.txtCodigo.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "This field cannot be left empty!"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "This field shall be the token you have been provided in order to Unlock the Softw" &
    "are."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Note: Being the only mandatory field into the application you must not forget the" &
    " typing of this information in order to obtain a License."
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem3)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.txtCodigo.SuperTip = SuperToolTip4
        Me.txtCodigo.TabIndex = 4
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EmptySpaceItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.EmptySpaceItem2.AppearanceItemCaption.Options.UseFont = True
        Me.EmptySpaceItem2.AppearanceItemCaption.Options.UseForeColor = True
        Me.EmptySpaceItem2.Control = Me.txtroña
        Me.EmptySpaceItem2.CustomizationFormText = "Security Code:"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 72)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(330, 24)
        Me.EmptySpaceItem2.Text = "Security Code:"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(118, 13)
        Me.EmptySpaceItem2.TextToControlDistance = 5
        '
        'txtConfirmar
        '
        Me.txtConfirmar.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtConfirmar.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.txtConfirmar.AppearanceItemCaption.Options.UseFont = True
        Me.txtConfirmar.AppearanceItemCaption.Options.UseForeColor = True
        Me.txtConfirmar.Control = Me.txtconfirmarContrasenha
        Me.txtConfirmar.CustomizationFormText = "Password:"
        Me.txtConfirmar.Location = New System.Drawing.Point(0, 72)
        Me.txtConfirmar.Name = "txtConfirmar"
        Me.txtConfirmar.Size = New System.Drawing.Size(330, 56)
        Me.txtConfirmar.Text = "Password:"
        Me.txtConfirmar.TextSize = New System.Drawing.Size(118, 13)
        Me.txtConfirmar.TextToControlDistance = 5
        '
        'Root
        '
        Me.Root.CustomizationFormText = "Root"
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem6, Me.LayoutControlItem5, Me.LayoutControlItem4})
        Me.Root.Location = New System.Drawing.Point(0, 0)
        Me.Root.Name = "Root"
        Me.Root.Size = New System.Drawing.Size(350, 106)
        Me.Root.Text = "Root"
        Me.Root.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem6.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem6.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem6.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem6.Control = Me.txtCodigo
        Me.LayoutControlItem6.CustomizationFormText = "Token:"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(330, 24)
        Me.LayoutControlItem6.Text = "Token:"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(172, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem5.Control = Me.txtEmail
        Me.LayoutControlItem5.CustomizationFormText = "E-Mail Address:"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(330, 38)
        Me.LayoutControlItem5.Text = "E-Mail Address:"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(172, 13)
        '
        'txtroña2
        '
        Me.txtroña2.Location = New System.Drawing.Point(188, 36)
        Me.txtroña2.Name = "txtroña2"
        Me.txtroña2.Properties.MaxLength = 50
        Me.txtroña2.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtroña2.Size = New System.Drawing.Size(150, 20)
        Me.txtroña2.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = "This field cannot be left empty!"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "This field shall be the token you have been provided in order to Unlock the Softw" &
    "are."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Note: Being the only mandatory field into the application you must not forget the" &
    " typing of this information in order to obtain a License."
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.txtroña2.SuperTip = SuperToolTip5
        Me.txtroña2.TabIndex = 9
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem4.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem4.Control = Me.txtroña2
        Me.LayoutControlItem4.CustomizationFormText = "Confirm Password:"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(330, 24)
        Me.LayoutControlItem4.Text = "Confirm Password:"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(172, 13)
        '
        'SecurityCodeUserControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LayoutControl1)
        Me.Name = "SecurityCodeUserControl"
        Me.Size = New System.Drawing.Size(350, 106)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.txtconfirmarContrasenha.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtroña.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtEmail.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtCodigo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtConfirmar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtroña2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents txtCodigo As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txtEmail As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txtroña As DevExpress.XtraEditors.TextEdit
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txtconfirmarContrasenha As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtConfirmar As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents txtroña2 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem

End Class
End Namespace

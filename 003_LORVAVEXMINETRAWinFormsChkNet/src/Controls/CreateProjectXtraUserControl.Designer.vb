Namespace Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateProjectXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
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
    Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem9 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem10 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip10 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem11 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip12 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem12 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip14 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem13 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip17 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem17 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem9 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem14 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem18 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip19 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem19 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem10 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem15 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem20 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim SuperToolTip21 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip
    Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Dim ToolTipItem11 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem
    Dim ToolTipSeparatorItem16 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem
    Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem
    Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl
    Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem = New DevExpress.XtraEditors.CheckEdit
    Me.selectiveDatabaseCreation = New DevExpress.XtraEditors.RadioGroup
    Me.CreateeBookDatabaseCheckEdit = New DevExpress.XtraEditors.CheckEdit
    Me.CreateEstuderDatabaseCheckEdit = New DevExpress.XtraEditors.CheckEdit
    Me.CreatePassDatabaseCheckEdit = New DevExpress.XtraEditors.CheckEdit
    Me.eBookDatabaseTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.EstuderDatabaseTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.PassDatabaseTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.PasswordTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.UserNameTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.ServerTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.ProjectCodeTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.ProjectNameTextEdit = New DevExpress.XtraEditors.TextEdit
    Me.Root1 = New DevExpress.XtraLayout.LayoutControlGroup
    Me.AsignLicenseWithProjectLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup
    Me.ProjectNameTextEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.ProjectCodeTextEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem
    Me.CreateProjectLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup
    Me.ServerTextEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.UserNameTextEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.PasswordTextEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.layoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem
    Me.layoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem
    Me.layoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem
    Me.CreateeBookDatabaseCheckEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.CreatePassDatabaseCheckEdit_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.EmptySpaceItem = New DevExpress.XtraLayout.EmptySpaceItem
    Me.selectiveDatabaseCreation_LayoutItem = New DevExpress.XtraLayout.LayoutControlItem
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1 = New DevExpress.XtraLayout.LayoutControlItem
    Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(WaitForm1), True, True, GetType(System.Windows.Forms.UserControl))
    CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.LayoutControl1.SuspendLayout()
    CType(Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.selectiveDatabaseCreation.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreateeBookDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreateEstuderDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreatePassDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.eBookDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.EstuderDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PassDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ProjectCodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ProjectNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.Root1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.AsignLicenseWithProjectLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ProjectNameTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ProjectCodeTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreateProjectLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.ServerTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.UserNameTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.PasswordTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.layoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.layoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.layoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreateeBookDatabaseCheckEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreateEstuderDatabaseCheckEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreatePassDatabaseCheckEdit_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.EmptySpaceItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.selectiveDatabaseCreation_LayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.CreateeBookDatabaseCheckEdit_LayoutItem1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'LayoutControl1
    '
    Me.LayoutControl1.Controls.Add(Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem)
    Me.LayoutControl1.Controls.Add(Me.selectiveDatabaseCreation)
    Me.LayoutControl1.Controls.Add(Me.CreateeBookDatabaseCheckEdit)
    Me.LayoutControl1.Controls.Add(Me.CreateEstuderDatabaseCheckEdit)
    Me.LayoutControl1.Controls.Add(Me.CreatePassDatabaseCheckEdit)
    Me.LayoutControl1.Controls.Add(Me.eBookDatabaseTextEdit)
    Me.LayoutControl1.Controls.Add(Me.EstuderDatabaseTextEdit)
    Me.LayoutControl1.Controls.Add(Me.PassDatabaseTextEdit)
    Me.LayoutControl1.Controls.Add(Me.PasswordTextEdit)
    Me.LayoutControl1.Controls.Add(Me.UserNameTextEdit)
    Me.LayoutControl1.Controls.Add(Me.ServerTextEdit)
    Me.LayoutControl1.Controls.Add(Me.ProjectCodeTextEdit)
    Me.LayoutControl1.Controls.Add(Me.ProjectNameTextEdit)
    Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
    Me.LayoutControl1.Name = "LayoutControl1"
    Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
    Me.LayoutControl1.Root = Me.Root1
    Me.LayoutControl1.Size = New System.Drawing.Size(467, 334)
    Me.LayoutControl1.TabIndex = 0
    Me.LayoutControl1.Text = "LayoutControl1"
    '
    'CreeteThisProjectOnServicesLockSerialLayoutControlItem
    '
    Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Location = New System.Drawing.Point(351, 168)
    Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Name = "CreeteThisProjectOnServicesLockSerialLayoutControlItem"
    Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Properties.Caption = "Autentificación de Windows"
    Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Size = New System.Drawing.Size(92, 19)
    Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.StyleController = Me.LayoutControl1
    Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.TabIndex = 16
    '
    'selectiveDatabaseCreation
    '
    Me.selectiveDatabaseCreation.Location = New System.Drawing.Point(24, 132)
    Me.selectiveDatabaseCreation.Name = "selectiveDatabaseCreation"
    Me.selectiveDatabaseCreation.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "SQL Express local"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Servidor Local"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Otro", False)})
    Me.selectiveDatabaseCreation.Size = New System.Drawing.Size(419, 32)
    Me.selectiveDatabaseCreation.StyleController = Me.LayoutControl1
    Me.selectiveDatabaseCreation.TabIndex = 15
    '
    'CreateeBookDatabaseCheckEdit
    '
    Me.CreateeBookDatabaseCheckEdit.Location = New System.Drawing.Point(351, 288)
    Me.CreateeBookDatabaseCheckEdit.Name = "CreateeBookDatabaseCheckEdit"
    Me.CreateeBookDatabaseCheckEdit.Properties.Caption = "Crear esta Base de Datos"
    Me.CreateeBookDatabaseCheckEdit.Size = New System.Drawing.Size(92, 19)
    Me.CreateeBookDatabaseCheckEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem9.Text = "Crear esta Base de Datos"
    ToolTipItem1.LeftIndent = 6
    ToolTipItem1.Text = "Si se marca, se da la opción de crear una nueva base de datos limpia (sin datos)" & _
        "."
    ToolTipTitleItem10.LeftIndent = 6
    ToolTipTitleItem10.Text = "Ayuda"
    SuperToolTip2.Items.Add(ToolTipTitleItem9)
    SuperToolTip2.Items.Add(ToolTipItem1)
    SuperToolTip2.Items.Add(ToolTipSeparatorItem9)
    SuperToolTip2.Items.Add(ToolTipTitleItem10)
    Me.CreateeBookDatabaseCheckEdit.SuperTip = SuperToolTip2
    Me.CreateeBookDatabaseCheckEdit.TabIndex = 14
    '
    'CreateEstuderDatabaseCheckEdit
    '
    Me.CreateEstuderDatabaseCheckEdit.Location = New System.Drawing.Point(351, 264)
    Me.CreateEstuderDatabaseCheckEdit.Name = "CreateEstuderDatabaseCheckEdit"
    Me.CreateEstuderDatabaseCheckEdit.Properties.Caption = "Crear esta Base de Datos"
    Me.CreateEstuderDatabaseCheckEdit.Size = New System.Drawing.Size(92, 19)
    Me.CreateEstuderDatabaseCheckEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem1.Text = "Crear esta Base de Datos"
    ToolTipItem2.LeftIndent = 6
    ToolTipItem2.Text = "Si se marca, se da la opción de crear una nueva base de datos limpia (sin datos)" & _
        "."
    ToolTipTitleItem2.LeftIndent = 6
    ToolTipTitleItem2.Text = "Ayuda"
    SuperToolTip3.Items.Add(ToolTipTitleItem1)
    SuperToolTip3.Items.Add(ToolTipItem2)
    SuperToolTip3.Items.Add(ToolTipSeparatorItem10)
    SuperToolTip3.Items.Add(ToolTipTitleItem2)
    Me.CreateEstuderDatabaseCheckEdit.SuperTip = SuperToolTip3
    Me.CreateEstuderDatabaseCheckEdit.TabIndex = 13
    '
    'CreatePassDatabaseCheckEdit
    '
    Me.CreatePassDatabaseCheckEdit.Location = New System.Drawing.Point(351, 240)
    Me.CreatePassDatabaseCheckEdit.Name = "CreatePassDatabaseCheckEdit"
    Me.CreatePassDatabaseCheckEdit.Properties.Caption = "Crear esta Base de Datos"
    Me.CreatePassDatabaseCheckEdit.Size = New System.Drawing.Size(92, 19)
    Me.CreatePassDatabaseCheckEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem11.Text = "Crear esta Base de Datos"
    ToolTipItem3.LeftIndent = 6
    ToolTipItem3.Text = "Si se marca, se da la opción de crear una nueva base de datos limpia (sin datos)" & _
        "."
    ToolTipTitleItem12.LeftIndent = 6
    ToolTipTitleItem12.Text = "Ayuda"
    SuperToolTip10.Items.Add(ToolTipTitleItem11)
    SuperToolTip10.Items.Add(ToolTipItem3)
    SuperToolTip10.Items.Add(ToolTipSeparatorItem11)
    SuperToolTip10.Items.Add(ToolTipTitleItem12)
    Me.CreatePassDatabaseCheckEdit.SuperTip = SuperToolTip10
    Me.CreatePassDatabaseCheckEdit.TabIndex = 12
    '
    'eBookDatabaseTextEdit
    '
    Me.eBookDatabaseTextEdit.Location = New System.Drawing.Point(189, 288)
    Me.eBookDatabaseTextEdit.Name = "eBookDatabaseTextEdit"
    Me.eBookDatabaseTextEdit.Properties.MaxLength = 50
    Me.eBookDatabaseTextEdit.Size = New System.Drawing.Size(158, 20)
    Me.eBookDatabaseTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem3.Text = "Base de Datos eBook"
    ToolTipItem4.LeftIndent = 6
    ToolTipItem4.Text = "Nombre que tendrá la Base de Datos de eBook"
    ToolTipTitleItem4.LeftIndent = 6
    ToolTipTitleItem4.Text = "Ayuda"
    SuperToolTip1.Items.Add(ToolTipTitleItem3)
    SuperToolTip1.Items.Add(ToolTipItem4)
    SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
    SuperToolTip1.Items.Add(ToolTipTitleItem4)
    Me.eBookDatabaseTextEdit.SuperTip = SuperToolTip1
    Me.eBookDatabaseTextEdit.TabIndex = 11
    '
    'EstuderDatabaseTextEdit
    '
    Me.EstuderDatabaseTextEdit.Location = New System.Drawing.Point(189, 264)
    Me.EstuderDatabaseTextEdit.Name = "EstuderDatabaseTextEdit"
    Me.EstuderDatabaseTextEdit.Properties.MaxLength = 50
    Me.EstuderDatabaseTextEdit.Size = New System.Drawing.Size(158, 20)
    Me.EstuderDatabaseTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem5.Text = "Base de Datos Estuder"
    ToolTipItem5.LeftIndent = 6
    ToolTipItem5.Text = "Nombre que tendrá la Base de Datos de Estuder"
    ToolTipTitleItem6.LeftIndent = 6
    ToolTipTitleItem6.Text = "Ayuda"
    SuperToolTip5.Items.Add(ToolTipTitleItem5)
    SuperToolTip5.Items.Add(ToolTipItem5)
    SuperToolTip5.Items.Add(ToolTipSeparatorItem2)
    SuperToolTip5.Items.Add(ToolTipTitleItem6)
    Me.EstuderDatabaseTextEdit.SuperTip = SuperToolTip5
    Me.EstuderDatabaseTextEdit.TabIndex = 10
    '
    'PassDatabaseTextEdit
    '
    Me.PassDatabaseTextEdit.Location = New System.Drawing.Point(189, 240)
    Me.PassDatabaseTextEdit.Name = "PassDatabaseTextEdit"
    Me.PassDatabaseTextEdit.Properties.MaxLength = 50
    Me.PassDatabaseTextEdit.Size = New System.Drawing.Size(158, 20)
    Me.PassDatabaseTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem7.Text = "Base de Datos HK"
    ToolTipItem6.LeftIndent = 6
    ToolTipItem6.Text = "Nombre que tendrá la Base de Datos de HK de Pass"
    ToolTipTitleItem8.LeftIndent = 6
    ToolTipTitleItem8.Text = "Ayuda"
    SuperToolTip6.Items.Add(ToolTipTitleItem7)
    SuperToolTip6.Items.Add(ToolTipItem6)
    SuperToolTip6.Items.Add(ToolTipSeparatorItem3)
    SuperToolTip6.Items.Add(ToolTipTitleItem8)
    Me.PassDatabaseTextEdit.SuperTip = SuperToolTip6
    Me.PassDatabaseTextEdit.TabIndex = 9
    '
    'PasswordTextEdit
    '
    Me.PasswordTextEdit.Location = New System.Drawing.Point(189, 216)
    Me.PasswordTextEdit.Name = "PasswordTextEdit"
    Me.PasswordTextEdit.Properties.MaxLength = 50
    Me.PasswordTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.PasswordTextEdit.Size = New System.Drawing.Size(158, 20)
    Me.PasswordTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem13.Text = "Clave del servidor"
    ToolTipItem7.LeftIndent = 6
    ToolTipItem7.Text = "Clave del servidor donde se instalará el proyecto."
    ToolTipTitleItem14.LeftIndent = 6
    ToolTipTitleItem14.Text = "Ayuda"
    SuperToolTip12.Items.Add(ToolTipTitleItem13)
    SuperToolTip12.Items.Add(ToolTipItem7)
    SuperToolTip12.Items.Add(ToolTipSeparatorItem12)
    SuperToolTip12.Items.Add(ToolTipTitleItem14)
    Me.PasswordTextEdit.SuperTip = SuperToolTip12
    Me.PasswordTextEdit.TabIndex = 8
    '
    'UserNameTextEdit
    '
    Me.UserNameTextEdit.Location = New System.Drawing.Point(189, 192)
    Me.UserNameTextEdit.Name = "UserNameTextEdit"
    Me.UserNameTextEdit.Properties.MaxLength = 50
    Me.UserNameTextEdit.Size = New System.Drawing.Size(158, 20)
    Me.UserNameTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem15.Text = "Nombre del Usuario"
    ToolTipItem8.LeftIndent = 6
    ToolTipItem8.Text = "Nombre del Usuario a crear en el servidor donde se instalará el proyecto."
    ToolTipTitleItem16.LeftIndent = 6
    ToolTipTitleItem16.Text = "Ayuda"
    SuperToolTip14.Items.Add(ToolTipTitleItem15)
    SuperToolTip14.Items.Add(ToolTipItem8)
    SuperToolTip14.Items.Add(ToolTipSeparatorItem13)
    SuperToolTip14.Items.Add(ToolTipTitleItem16)
    Me.UserNameTextEdit.SuperTip = SuperToolTip14
    Me.UserNameTextEdit.TabIndex = 7
    '
    'ServerTextEdit
    '
    Me.ServerTextEdit.EditValue = String.Empty
    Me.ServerTextEdit.Location = New System.Drawing.Point(189, 168)
    Me.ServerTextEdit.Name = "ServerTextEdit"
    Me.ServerTextEdit.Properties.MaxLength = 150
    Me.ServerTextEdit.Size = New System.Drawing.Size(158, 20)
    Me.ServerTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem17.Text = "Servidor de instalación"
    ToolTipItem9.LeftIndent = 6
    ToolTipItem9.Text = "Servidor donde se instalará el proyecto."
    ToolTipTitleItem18.LeftIndent = 6
    ToolTipTitleItem18.Text = "Ayuda"
    SuperToolTip17.Items.Add(ToolTipTitleItem17)
    SuperToolTip17.Items.Add(ToolTipItem9)
    SuperToolTip17.Items.Add(ToolTipSeparatorItem14)
    SuperToolTip17.Items.Add(ToolTipTitleItem18)
    Me.ServerTextEdit.SuperTip = SuperToolTip17
    Me.ServerTextEdit.TabIndex = 6
    '
    'ProjectCodeTextEdit
    '
    Me.ProjectCodeTextEdit.Location = New System.Drawing.Point(189, 66)
    Me.ProjectCodeTextEdit.Name = "ProjectCodeTextEdit"
    Me.ProjectCodeTextEdit.Properties.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
    Me.ProjectCodeTextEdit.Properties.MaxLength = 4
    Me.ProjectCodeTextEdit.Size = New System.Drawing.Size(178, 20)
    Me.ProjectCodeTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem19.Text = "Código del Proyecto"
    ToolTipItem10.LeftIndent = 6
    ToolTipItem10.Text = "Código único de un proyecto. El mismo debe tener de 1 a 4 letras (mayúsculas)."
    ToolTipTitleItem20.LeftIndent = 6
    ToolTipTitleItem20.Text = "Ayuda"
    SuperToolTip19.Items.Add(ToolTipTitleItem19)
    SuperToolTip19.Items.Add(ToolTipItem10)
    SuperToolTip19.Items.Add(ToolTipSeparatorItem15)
    SuperToolTip19.Items.Add(ToolTipTitleItem20)
    Me.ProjectCodeTextEdit.SuperTip = SuperToolTip19
    Me.ProjectCodeTextEdit.TabIndex = 5
    '
    'ProjectNameTextEdit
    '
    Me.ProjectNameTextEdit.Location = New System.Drawing.Point(189, 42)
    Me.ProjectNameTextEdit.Name = "ProjectNameTextEdit"
    Me.ProjectNameTextEdit.Properties.MaxLength = 50
    Me.ProjectNameTextEdit.Size = New System.Drawing.Size(178, 20)
    Me.ProjectNameTextEdit.StyleController = Me.LayoutControl1
    ToolTipTitleItem21.Text = "Nombre del Proyecto"
    ToolTipItem11.LeftIndent = 6
    ToolTipItem11.Text = "Nombre que se quiera darle al proyecto."
    ToolTipTitleItem22.LeftIndent = 6
    ToolTipTitleItem22.Text = "Ayuda"
    SuperToolTip21.Items.Add(ToolTipTitleItem21)
    SuperToolTip21.Items.Add(ToolTipItem11)
    SuperToolTip21.Items.Add(ToolTipSeparatorItem16)
    SuperToolTip21.Items.Add(ToolTipTitleItem22)
    Me.ProjectNameTextEdit.SuperTip = SuperToolTip21
    Me.ProjectNameTextEdit.TabIndex = 4
    '
    'Root1
    '
    Me.Root1.CustomizationFormText = "ECP"
    Me.Root1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
    Me.Root1.GroupBordersVisible = False
    Me.Root1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.AsignLicenseWithProjectLayoutControlGroup, Me.CreateProjectLayoutControlGroup})
    Me.Root1.Name = "Root1"
    Me.Root1.Size = New System.Drawing.Size(467, 334)
    Me.Root1.TextVisible = False
    '
    'AsignLicenseWithProjectLayoutControlGroup
    '
    Me.AsignLicenseWithProjectLayoutControlGroup.CustomizationFormText = "Datos sobre la Licencia de este Proyecto"
    Me.AsignLicenseWithProjectLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ProjectNameTextEdit_LayoutItem, Me.ProjectCodeTextEdit_LayoutItem, Me.EmptySpaceItem1})
    Me.AsignLicenseWithProjectLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
    Me.AsignLicenseWithProjectLayoutControlGroup.Name = "AsignLicenseWithProjectLayoutControlGroup"
    Me.AsignLicenseWithProjectLayoutControlGroup.Size = New System.Drawing.Size(447, 90)
    Me.AsignLicenseWithProjectLayoutControlGroup.Text = "Datos sobre la Licencia de este Proyecto"
    '
    'ProjectNameTextEdit_LayoutItem
    '
    Me.ProjectNameTextEdit_LayoutItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ProjectNameTextEdit_LayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.ProjectNameTextEdit_LayoutItem.AppearanceItemCaption.Options.UseFont = True
    Me.ProjectNameTextEdit_LayoutItem.AppearanceItemCaption.Options.UseForeColor = True
    Me.ProjectNameTextEdit_LayoutItem.Control = Me.ProjectNameTextEdit
    Me.ProjectNameTextEdit_LayoutItem.CustomizationFormText = "Nombre del Proyecto:"
    Me.ProjectNameTextEdit_LayoutItem.Location = New System.Drawing.Point(0, 0)
    Me.ProjectNameTextEdit_LayoutItem.Name = "ProjectNameTextEdit_LayoutItem"
    Me.ProjectNameTextEdit_LayoutItem.Size = New System.Drawing.Size(347, 24)
    Me.ProjectNameTextEdit_LayoutItem.Text = "Nombre del Proyecto:"
    Me.ProjectNameTextEdit_LayoutItem.TextSize = New System.Drawing.Size(162, 13)
    '
    'ProjectCodeTextEdit_LayoutItem
    '
    Me.ProjectCodeTextEdit_LayoutItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ProjectCodeTextEdit_LayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.ProjectCodeTextEdit_LayoutItem.AppearanceItemCaption.Options.UseFont = True
    Me.ProjectCodeTextEdit_LayoutItem.AppearanceItemCaption.Options.UseForeColor = True
    Me.ProjectCodeTextEdit_LayoutItem.Control = Me.ProjectCodeTextEdit
    Me.ProjectCodeTextEdit_LayoutItem.CustomizationFormText = "Código del Proyecto:"
    Me.ProjectCodeTextEdit_LayoutItem.Location = New System.Drawing.Point(0, 24)
    Me.ProjectCodeTextEdit_LayoutItem.Name = "ProjectCodeTextEdit_LayoutItem"
    Me.ProjectCodeTextEdit_LayoutItem.Size = New System.Drawing.Size(347, 24)
    Me.ProjectCodeTextEdit_LayoutItem.Text = "Código del Proyecto:"
    Me.ProjectCodeTextEdit_LayoutItem.TextSize = New System.Drawing.Size(162, 13)
    '
    'EmptySpaceItem1
    '
    Me.EmptySpaceItem1.AllowHotTrack = False
    Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
    Me.EmptySpaceItem1.Location = New System.Drawing.Point(347, 0)
    Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
    Me.EmptySpaceItem1.Size = New System.Drawing.Size(76, 48)
    Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
    '
    'CreateProjectLayoutControlGroup
    '
    Me.CreateProjectLayoutControlGroup.CustomizationFormText = "Creación del Proyecto"
    Me.CreateProjectLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.ServerTextEdit_LayoutItem, Me.UserNameTextEdit_LayoutItem, Me.PasswordTextEdit_LayoutItem, Me.layoutControlItem3, Me.layoutControlItem2, Me.layoutControlItem1, Me.CreateeBookDatabaseCheckEdit_LayoutItem, Me.CreateEstuderDatabaseCheckEdit_LayoutItem, Me.CreatePassDatabaseCheckEdit_LayoutItem, Me.EmptySpaceItem, Me.selectiveDatabaseCreation_LayoutItem, Me.CreateeBookDatabaseCheckEdit_LayoutItem1})
    Me.CreateProjectLayoutControlGroup.Location = New System.Drawing.Point(0, 90)
    Me.CreateProjectLayoutControlGroup.Name = "CreateProjectLayoutControlGroup"
    Me.CreateProjectLayoutControlGroup.Size = New System.Drawing.Size(447, 224)
    Me.CreateProjectLayoutControlGroup.Text = "Creación del Proyecto"
    '
    'ServerTextEdit_LayoutItem
    '
    Me.ServerTextEdit_LayoutItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ServerTextEdit_LayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.ServerTextEdit_LayoutItem.AppearanceItemCaption.Options.UseFont = True
    Me.ServerTextEdit_LayoutItem.AppearanceItemCaption.Options.UseForeColor = True
    Me.ServerTextEdit_LayoutItem.Control = Me.ServerTextEdit
    Me.ServerTextEdit_LayoutItem.CustomizationFormText = "Nombre del Servidor:"
    Me.ServerTextEdit_LayoutItem.Location = New System.Drawing.Point(0, 36)
    Me.ServerTextEdit_LayoutItem.Name = "ServerTextEdit_LayoutItem"
    Me.ServerTextEdit_LayoutItem.Size = New System.Drawing.Size(327, 24)
    Me.ServerTextEdit_LayoutItem.Text = "Nombre del Servidor:"
    Me.ServerTextEdit_LayoutItem.TextSize = New System.Drawing.Size(162, 13)
    '
    'UserNameTextEdit_LayoutItem
    '
    Me.UserNameTextEdit_LayoutItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.UserNameTextEdit_LayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.UserNameTextEdit_LayoutItem.AppearanceItemCaption.Options.UseFont = True
    Me.UserNameTextEdit_LayoutItem.AppearanceItemCaption.Options.UseForeColor = True
    Me.UserNameTextEdit_LayoutItem.Control = Me.UserNameTextEdit
    Me.UserNameTextEdit_LayoutItem.CustomizationFormText = "Usuario:"
    Me.UserNameTextEdit_LayoutItem.Location = New System.Drawing.Point(0, 60)
    Me.UserNameTextEdit_LayoutItem.Name = "UserNameTextEdit_LayoutItem"
    Me.UserNameTextEdit_LayoutItem.Size = New System.Drawing.Size(327, 24)
    Me.UserNameTextEdit_LayoutItem.Text = "Usuario:"
    Me.UserNameTextEdit_LayoutItem.TextSize = New System.Drawing.Size(162, 13)
    '
    'PasswordTextEdit_LayoutItem
    '
    Me.PasswordTextEdit_LayoutItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.PasswordTextEdit_LayoutItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.PasswordTextEdit_LayoutItem.AppearanceItemCaption.Options.UseFont = True
    Me.PasswordTextEdit_LayoutItem.AppearanceItemCaption.Options.UseForeColor = True
    Me.PasswordTextEdit_LayoutItem.Control = Me.PasswordTextEdit
    Me.PasswordTextEdit_LayoutItem.CustomizationFormText = "Clave:"
    Me.PasswordTextEdit_LayoutItem.Location = New System.Drawing.Point(0, 84)
    Me.PasswordTextEdit_LayoutItem.Name = "PasswordTextEdit_LayoutItem"
    Me.PasswordTextEdit_LayoutItem.Size = New System.Drawing.Size(327, 24)
    Me.PasswordTextEdit_LayoutItem.Text = "Clave:"
    Me.PasswordTextEdit_LayoutItem.TextSize = New System.Drawing.Size(162, 13)
    '
    'layoutControlItem3
    '
    Me.layoutControlItem3.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.layoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.layoutControlItem3.AppearanceItemCaption.Options.UseFont = True
    Me.layoutControlItem3.AppearanceItemCaption.Options.UseForeColor = True
    Me.layoutControlItem3.Control = Me.PassDatabaseTextEdit
    Me.layoutControlItem3.CustomizationFormText = "Base de Datos HK:"
    Me.layoutControlItem3.Location = New System.Drawing.Point(0, 108)
    Me.layoutControlItem3.Name = "layoutControlItem3"
    Me.layoutControlItem3.Size = New System.Drawing.Size(327, 24)
    Me.layoutControlItem3.Text = "Base de Datos HK:"
    Me.layoutControlItem3.TextSize = New System.Drawing.Size(162, 13)
    '
    'layoutControlItem2
    '
    Me.layoutControlItem2.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.layoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.layoutControlItem2.AppearanceItemCaption.Options.UseFont = True
    Me.layoutControlItem2.AppearanceItemCaption.Options.UseForeColor = True
    Me.layoutControlItem2.Control = Me.EstuderDatabaseTextEdit
    Me.layoutControlItem2.CustomizationFormText = "Base de Datos Estuder:"
    Me.layoutControlItem2.Location = New System.Drawing.Point(0, 132)
    Me.layoutControlItem2.Name = "layoutControlItem2"
    Me.layoutControlItem2.Size = New System.Drawing.Size(327, 24)
    Me.layoutControlItem2.Text = "Base de Datos Estuder:"
    Me.layoutControlItem2.TextSize = New System.Drawing.Size(162, 13)
    '
    'layoutControlItem1
    '
    Me.layoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.layoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
    Me.layoutControlItem1.AppearanceItemCaption.Options.UseFont = True
    Me.layoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
    Me.layoutControlItem1.Control = Me.eBookDatabaseTextEdit
    Me.layoutControlItem1.CustomizationFormText = "Base de Datos eBook:"
    Me.layoutControlItem1.Location = New System.Drawing.Point(0, 156)
    Me.layoutControlItem1.Name = "layoutControlItem1"
    Me.layoutControlItem1.Size = New System.Drawing.Size(327, 26)
    Me.layoutControlItem1.Text = "Base de Datos eBook:"
    Me.layoutControlItem1.TextSize = New System.Drawing.Size(162, 13)
    '
    'CreateeBookDatabaseCheckEdit_LayoutItem
    '
    Me.CreateeBookDatabaseCheckEdit_LayoutItem.Control = Me.CreateeBookDatabaseCheckEdit
    Me.CreateeBookDatabaseCheckEdit_LayoutItem.CustomizationFormText = "CreateeBookDatabaseCheckEdit_LayoutItem"
    Me.CreateeBookDatabaseCheckEdit_LayoutItem.Location = New System.Drawing.Point(327, 156)
    Me.CreateeBookDatabaseCheckEdit_LayoutItem.Name = "CreateeBookDatabaseCheckEdit_LayoutItem"
    Me.CreateeBookDatabaseCheckEdit_LayoutItem.Size = New System.Drawing.Size(96, 26)
    Me.CreateeBookDatabaseCheckEdit_LayoutItem.TextSize = New System.Drawing.Size(0, 0)
    Me.CreateeBookDatabaseCheckEdit_LayoutItem.TextVisible = False
    '
    'CreateEstuderDatabaseCheckEdit_LayoutItem
    '
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem.Control = Me.CreateEstuderDatabaseCheckEdit
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem.CustomizationFormText = "CreateEstuderDatabaseCheckEdit_LayoutItem"
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem.Location = New System.Drawing.Point(327, 132)
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem.Name = "CreateEstuderDatabaseCheckEdit_LayoutItem"
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem.Size = New System.Drawing.Size(96, 24)
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem.TextSize = New System.Drawing.Size(0, 0)
    Me.CreateEstuderDatabaseCheckEdit_LayoutItem.TextVisible = False
    '
    'CreatePassDatabaseCheckEdit_LayoutItem
    '
    Me.CreatePassDatabaseCheckEdit_LayoutItem.Control = Me.CreatePassDatabaseCheckEdit
    Me.CreatePassDatabaseCheckEdit_LayoutItem.CustomizationFormText = "CreatePassDatabaseCheckEdit_LayoutItem"
    Me.CreatePassDatabaseCheckEdit_LayoutItem.Location = New System.Drawing.Point(327, 108)
    Me.CreatePassDatabaseCheckEdit_LayoutItem.Name = "CreatePassDatabaseCheckEdit_LayoutItem"
    Me.CreatePassDatabaseCheckEdit_LayoutItem.Size = New System.Drawing.Size(96, 24)
    Me.CreatePassDatabaseCheckEdit_LayoutItem.TextSize = New System.Drawing.Size(0, 0)
    Me.CreatePassDatabaseCheckEdit_LayoutItem.TextVisible = False
    '
    'EmptySpaceItem
    '
    Me.EmptySpaceItem.AllowHotTrack = False
    Me.EmptySpaceItem.CustomizationFormText = "EmptySpaceItem"
    Me.EmptySpaceItem.Location = New System.Drawing.Point(327, 59)
    Me.EmptySpaceItem.Name = "EmptySpaceItem"
    Me.EmptySpaceItem.Size = New System.Drawing.Size(96, 49)
    Me.EmptySpaceItem.TextSize = New System.Drawing.Size(0, 0)
    '
    'selectiveDatabaseCreation_LayoutItem
    '
    Me.selectiveDatabaseCreation_LayoutItem.Control = Me.selectiveDatabaseCreation
    Me.selectiveDatabaseCreation_LayoutItem.CustomizationFormText = "selectiveDatabaseCreation"
    Me.selectiveDatabaseCreation_LayoutItem.Location = New System.Drawing.Point(0, 0)
    Me.selectiveDatabaseCreation_LayoutItem.MaxSize = New System.Drawing.Size(0, 36)
    Me.selectiveDatabaseCreation_LayoutItem.MinSize = New System.Drawing.Size(220, 36)
    Me.selectiveDatabaseCreation_LayoutItem.Name = "selectiveDatabaseCreation"
    Me.selectiveDatabaseCreation_LayoutItem.Size = New System.Drawing.Size(423, 36)
    Me.selectiveDatabaseCreation_LayoutItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
    Me.selectiveDatabaseCreation_LayoutItem.TextSize = New System.Drawing.Size(0, 0)
    Me.selectiveDatabaseCreation_LayoutItem.TextVisible = False
    '
    'CreateeBookDatabaseCheckEdit_LayoutItem1
    '
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1.Control = Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1.CustomizationFormText = "CreateeBookDatabaseCheckEdit_LayoutItem1"
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1.Location = New System.Drawing.Point(327, 36)
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1.Name = "CreateeBookDatabaseCheckEdit_LayoutItem1"
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1.Size = New System.Drawing.Size(96, 23)
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1.TextSize = New System.Drawing.Size(0, 0)
    Me.CreateeBookDatabaseCheckEdit_LayoutItem1.TextVisible = False
    '
    'CreateProjectXtraUserControl
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.LayoutControl1)
    Me.Name = "CreateProjectXtraUserControl"
    Me.Size = New System.Drawing.Size(467, 334)
    CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.LayoutControl1.ResumeLayout(False)
    CType(Me.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.selectiveDatabaseCreation.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreateeBookDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreateEstuderDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreatePassDatabaseCheckEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.eBookDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.EstuderDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PassDatabaseTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PasswordTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.UserNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ServerTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ProjectCodeTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ProjectNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.Root1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.AsignLicenseWithProjectLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ProjectNameTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ProjectCodeTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreateProjectLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.ServerTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.UserNameTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.PasswordTextEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.layoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.layoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.layoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreateeBookDatabaseCheckEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreateEstuderDatabaseCheckEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreatePassDatabaseCheckEdit_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.EmptySpaceItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.selectiveDatabaseCreation_LayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.CreateeBookDatabaseCheckEdit_LayoutItem1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
  Friend WithEvents Root1 As DevExpress.XtraLayout.LayoutControlGroup
  Friend WithEvents ServerTextEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents UserNameTextEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents PasswordTextEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents layoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents layoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents layoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents CreatePassDatabaseCheckEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents CreateEstuderDatabaseCheckEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents CreateeBookDatabaseCheckEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents EmptySpaceItem As DevExpress.XtraLayout.EmptySpaceItem
  Public WithEvents ProjectNameTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents ProjectCodeTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents ServerTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents PasswordTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents UserNameTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents PassDatabaseTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents EstuderDatabaseTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents eBookDatabaseTextEdit As DevExpress.XtraEditors.TextEdit
  Public WithEvents CreateeBookDatabaseCheckEdit As DevExpress.XtraEditors.CheckEdit
  Public WithEvents CreateEstuderDatabaseCheckEdit As DevExpress.XtraEditors.CheckEdit
  Public WithEvents CreatePassDatabaseCheckEdit As DevExpress.XtraEditors.CheckEdit
  Friend WithEvents AsignLicenseWithProjectLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
  Friend WithEvents ProjectNameTextEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents ProjectCodeTextEdit_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
  Friend WithEvents CreateProjectLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
  Friend WithEvents selectiveDatabaseCreation As DevExpress.XtraEditors.RadioGroup
  Friend WithEvents selectiveDatabaseCreation_LayoutItem As DevExpress.XtraLayout.LayoutControlItem
  Friend WithEvents CreeteThisProjectOnServicesLockSerialLayoutControlItem As DevExpress.XtraEditors.CheckEdit
  Friend WithEvents CreateeBookDatabaseCheckEdit_LayoutItem1 As DevExpress.XtraLayout.LayoutControlItem
  Private WithEvents SplashScreenManager1 As DevExpress.XtraSplashScreen.SplashScreenManager

End Class
End Namespace

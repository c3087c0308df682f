Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC190010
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
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC190010))
        Me.cmdListDatabase = New DevExpress.XtraEditors.SimpleButton()
        Me.ActualServerLayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.cmdCreateProject = New DevExpress.XtraEditors.SimpleButton()
        Me.cmdTestConfig = New DevExpress.XtraEditors.SimpleButton()
        Me.ActualServerLayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.cmdListDatabaseLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.cmdTestConfigLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.cmdCreateProjectLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ucProjectInfo = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ActualServerLayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActualServerLayoutControl.SuspendLayout()
        CType(Me.ActualServerLayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdListDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdTestConfigLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdCreateProjectLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Size = New System.Drawing.Size(711, 49)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ucProjectInfo)
        Me.ClientPanel.Controls.Add(Me.ActualServerLayoutControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(711, 419)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "window.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "explorer.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "databases.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "process.ico")
        '
        'cmdListDatabase
        '
        Me.cmdListDatabase.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Process
        Me.cmdListDatabase.Location = New System.Drawing.Point(12, 12)
        Me.cmdListDatabase.Name = "cmdListDatabase"
        Me.cmdListDatabase.Size = New System.Drawing.Size(59, 22)
        Me.cmdListDatabase.StyleController = Me.ActualServerLayoutControl
        Me.cmdListDatabase.TabIndex = 1
        Me.cmdListDatabase.Text = "..."
        '
        'ActualServerLayoutControl
        '
        Me.ActualServerLayoutControl.Controls.Add(Me.cmdCreateProject)
        Me.ActualServerLayoutControl.Controls.Add(Me.cmdTestConfig)
        Me.ActualServerLayoutControl.Controls.Add(Me.cmdListDatabase)
        Me.ActualServerLayoutControl.Location = New System.Drawing.Point(205, 330)
        Me.ActualServerLayoutControl.Name = "ActualServerLayoutControl"
        Me.ActualServerLayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.ActualServerLayoutControl.Root = Me.ActualServerLayoutControlGroup
        Me.ActualServerLayoutControl.Size = New System.Drawing.Size(297, 55)
        Me.ActualServerLayoutControl.TabIndex = 2
        Me.ActualServerLayoutControl.Text = "LayoutControl2"
        '
        'cmdCreateProject
        '
        Me.cmdCreateProject.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Process
        Me.cmdCreateProject.Location = New System.Drawing.Point(206, 12)
        Me.cmdCreateProject.Name = "cmdCreateProject"
        Me.cmdCreateProject.Size = New System.Drawing.Size(79, 22)
        Me.cmdCreateProject.StyleController = Me.ActualServerLayoutControl
        ToolTipTitleItem1.Text = "Create Project"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Load project information and create the project in the new databases."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "F1 Show Help"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem2)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.cmdCreateProject.SuperTip = SuperToolTip1
        Me.cmdCreateProject.TabIndex = 5
        Me.cmdCreateProject.Text = "Create Project"
        '
        'cmdTestConfig
        '
        Me.cmdTestConfig.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.Process
        Me.cmdTestConfig.Location = New System.Drawing.Point(75, 12)
        Me.cmdTestConfig.Name = "cmdTestConfig"
        Me.cmdTestConfig.Size = New System.Drawing.Size(127, 22)
        Me.cmdTestConfig.StyleController = Me.ActualServerLayoutControl
        ToolTipTitleItem3.Text = "Test Server Configuration"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Check if the required databases and table are present in the server."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "F1 Show Help"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem4)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.cmdTestConfig.SuperTip = SuperToolTip2
        Me.cmdTestConfig.TabIndex = 4
        Me.cmdTestConfig.Text = "Test Server Configuration"
        '
        'ActualServerLayoutControlGroup
        '
        Me.ActualServerLayoutControlGroup.CustomizationFormText = "ActualServerLayoutControlGroup"
        Me.ActualServerLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.ActualServerLayoutControlGroup.GroupBordersVisible = False
        Me.ActualServerLayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.cmdListDatabaseLayoutControlItem, Me.cmdTestConfigLayoutControlItem, Me.cmdCreateProjectLayoutControlItem})
        Me.ActualServerLayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.ActualServerLayoutControlGroup.Name = "ActualServerLayoutControlGroup"
        Me.ActualServerLayoutControlGroup.Size = New System.Drawing.Size(297, 55)
        Me.ActualServerLayoutControlGroup.Text = "ActualServerLayoutControlGroup"
        Me.ActualServerLayoutControlGroup.TextVisible = False
        '
        'cmdListDatabaseLayoutControlItem
        '
        Me.cmdListDatabaseLayoutControlItem.Control = Me.cmdListDatabase
        Me.cmdListDatabaseLayoutControlItem.CustomizationFormText = "LCI Read"
        Me.cmdListDatabaseLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.cmdListDatabaseLayoutControlItem.Name = "LCI Read"
        Me.cmdListDatabaseLayoutControlItem.Size = New System.Drawing.Size(63, 35)
        Me.cmdListDatabaseLayoutControlItem.Text = "LCI Read"
        Me.cmdListDatabaseLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.cmdListDatabaseLayoutControlItem.TextToControlDistance = 0
        Me.cmdListDatabaseLayoutControlItem.TextVisible = False
        '
        'cmdTestConfigLayoutControlItem
        '
        Me.cmdTestConfigLayoutControlItem.Control = Me.cmdTestConfig
        Me.cmdTestConfigLayoutControlItem.CustomizationFormText = "LCI Compare"
        Me.cmdTestConfigLayoutControlItem.Location = New System.Drawing.Point(63, 0)
        Me.cmdTestConfigLayoutControlItem.Name = "LCI Compare"
        Me.cmdTestConfigLayoutControlItem.Size = New System.Drawing.Size(131, 35)
        Me.cmdTestConfigLayoutControlItem.Text = "LCI Compare"
        Me.cmdTestConfigLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.cmdTestConfigLayoutControlItem.TextToControlDistance = 0
        Me.cmdTestConfigLayoutControlItem.TextVisible = False
        '
        'cmdCreateProjectLayoutControlItem
        '
        Me.cmdCreateProjectLayoutControlItem.Control = Me.cmdCreateProject
        Me.cmdCreateProjectLayoutControlItem.CustomizationFormText = "LCI write"
        Me.cmdCreateProjectLayoutControlItem.Location = New System.Drawing.Point(194, 0)
        Me.cmdCreateProjectLayoutControlItem.Name = "LCI write"
        Me.cmdCreateProjectLayoutControlItem.Size = New System.Drawing.Size(83, 35)
        Me.cmdCreateProjectLayoutControlItem.Text = "LCI write"
        Me.cmdCreateProjectLayoutControlItem.TextSize = New System.Drawing.Size(0, 0)
        Me.cmdCreateProjectLayoutControlItem.TextToControlDistance = 0
        Me.cmdCreateProjectLayoutControlItem.TextVisible = False
        '
        'ucProjectInfo
        '
        Me.ucProjectInfo.AllowSelectDatabaseCreation = True
        Me.ucProjectInfo.CreateDatabases = False
        Me.ucProjectInfo.LicenseInfo = Nothing
        Me.ucProjectInfo.LicenseServiceProxy = Nothing
        Me.ucProjectInfo.Location = New System.Drawing.Point(116, 10)
        Me.ucProjectInfo.Name = "ucProjectInfo"
        Me.ucProjectInfo.ProjectInfo = Nothing
        Me.ucProjectInfo.ReadOnly = True
        Me.ucProjectInfo.ShowProjectInfo = True
        Me.ucProjectInfo.Size = New System.Drawing.Size(467, 331)
        Me.ucProjectInfo.TabIndex = 3
        '
        'xCNC190010
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(711, 499)
        Me.Name = "xCNC190010"
        Me.Text = "Project Configuration"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ActualServerLayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActualServerLayoutControl.ResumeLayout(False)
        CType(Me.ActualServerLayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdListDatabaseLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdTestConfigLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdCreateProjectLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdListDatabase As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ActualServerLayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ActualServerLayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents cmdListDatabaseLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents cmdTestConfig As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents cmdTestConfigLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents cmdCreateProjectLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ucProjectInfo As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl
    Friend WithEvents cmdCreateProject As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC100014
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC100014))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.DownloadSatellitesXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.DownloadSatellitesXtraUserControl()
        Me.Ribbon_MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.FileRibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.NextBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.UpdateVersionsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection_Ribbon = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection_Ribbon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.NextBarButtonItem, Me.UpdateVersionsBarButtonItem})
        Me.RibbonControl.LargeImages = Me.ImageCollection_Ribbon
        Me.RibbonControl.MaxItemId = 10
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.Ribbon_MainPage})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Far
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(848, 141)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.DownloadSatellitesXtraUserControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Size = New System.Drawing.Size(848, 494)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "")
        '
        'DownloadSatellitesXtraUserControl1
        '
        Me.DownloadSatellitesXtraUserControl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DownloadSatellitesXtraUserControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DownloadSatellitesXtraUserControl1.LicenseServiceProxy = Nothing
        Me.DownloadSatellitesXtraUserControl1.Location = New System.Drawing.Point(0, 0)
        Me.DownloadSatellitesXtraUserControl1.Name = "DownloadSatellitesXtraUserControl1"
        Me.DownloadSatellitesXtraUserControl1.Project = Nothing
        Me.DownloadSatellitesXtraUserControl1.Size = New System.Drawing.Size(848, 494)
        Me.DownloadSatellitesXtraUserControl1.TabIndex = 0
        '
        'Ribbon_MainPage
        '
        Me.Ribbon_MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.FileRibbonPageGroup})
        Me.Ribbon_MainPage.Name = "Ribbon_MainPage"
        Me.Ribbon_MainPage.Text = "Nuevo Proyecto"
        '
        'FileRibbonPageGroup
        '
        Me.FileRibbonPageGroup.ItemLinks.Add(Me.NextBarButtonItem)
        Me.FileRibbonPageGroup.ItemLinks.Add(Me.UpdateVersionsBarButtonItem)
        Me.FileRibbonPageGroup.Name = "FileRibbonPageGroup"
        Me.FileRibbonPageGroup.Text = "Nuevo Proyecto"
        '
        'NextBarButtonItem
        '
        Me.NextBarButtonItem.Caption = "Proyecto Nuevo"
        Me.NextBarButtonItem.Id = 8
        Me.NextBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.NextBarButtonItem.Name = "NextBarButtonItem"
        ToolTipTitleItem1.Text = "Proyecto Nuevo"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Instancia un proyecto manualmente."
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Haga Clic para Continuar"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.NextBarButtonItem.SuperTip = SuperToolTip1
        '
        'UpdateVersionsBarButtonItem
        '
        Me.UpdateVersionsBarButtonItem.Caption = "Actualizar Versiones"
        Me.UpdateVersionsBarButtonItem.Id = 9
        Me.UpdateVersionsBarButtonItem.ImageOptions.Image = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.ChkList32BarButtonItemImage
        Me.UpdateVersionsBarButtonItem.ImageOptions.LargeImage = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.Resources.Resources.ChkList32BarButtonItemLargeImage
        Me.UpdateVersionsBarButtonItem.Name = "UpdateVersionsBarButtonItem"
        ToolTipTitleItem3.Text = "Actualizar Versiones"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Le indica a la aplicacion que basado en la licencia esta autorizado a instalar, p" & _
    "or lo tanto permite la instalacion de aquellas versiones que no hayan sido insta" & _
    "ladas o que tengan una version superior"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Haga Clic para Continuar"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.UpdateVersionsBarButtonItem.SuperTip = SuperToolTip2
        '
        'ImageCollection_Ribbon
        '
        Me.ImageCollection_Ribbon.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection_Ribbon.ImageStream = CType(resources.GetObject("ImageCollection_Ribbon.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection_Ribbon.Images.SetKeyName(0, "CS0014_NewProjectBarButtonItemLargeImage")
        '
        'xCNC100014
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(848, 659)
        Me.IconOptions.Icon = CType(resources.GetObject("$this.IconOptions.Icon"), System.Drawing.Icon)
        Me.Name = "xCNC100014"
        Me.Text = "Nuevo Proyecto"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection_Ribbon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DownloadSatellitesXtraUserControl1 As MINETRA.WinForms.Chk_Net.Controls.DownloadSatellitesXtraUserControl
    Friend WithEvents NextBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageCollection_Ribbon As DevExpress.Utils.ImageCollection
    Friend WithEvents Ribbon_MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents FileRibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents UpdateVersionsBarButtonItem As DevExpress.XtraBars.BarButtonItem
End Class
End Namespace

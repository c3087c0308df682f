Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xCNC210010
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(xCNC210010))
        Me.ctrlCreateProject = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl
        Me.btnCopyDatabases = New DevExpress.XtraEditors.SimpleButton
        Me.btnCopy = New DevExpress.XtraEditors.SimpleButton
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.ExpandCollapseItem.Name = ""
        Me.RibbonControl.Size = New System.Drawing.Size(657, 49)
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.btnCancel)
        Me.ClientPanel.Controls.Add(Me.btnCopy)
        Me.ClientPanel.Controls.Add(Me.btnCopyDatabases)
        Me.ClientPanel.Controls.Add(Me.ctrlCreateProject)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 49)
        Me.ClientPanel.Size = New System.Drawing.Size(657, 344)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "delete_16x16.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "data_add_16x16.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "data_edit_16x16.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "data_(add)_16x16.bmp")
        '
        'ctrlCreateProject
        '
        Me.ctrlCreateProject.AllowSelectDatabaseCreation = False
        Me.ctrlCreateProject.CreateDatabases = True
        Me.ctrlCreateProject.LicenseInfo = Nothing
        Me.ctrlCreateProject.Location = New System.Drawing.Point(91, 48)
        Me.ctrlCreateProject.Name = "ctrlCreateProject"
        Me.ctrlCreateProject.ProjectInfo = Nothing
        Me.ctrlCreateProject.ReadOnly = True
        Me.ctrlCreateProject.Size = New System.Drawing.Size(467, 217)
        Me.ctrlCreateProject.TabIndex = 0
        '
        'btnCopyDatabases
        '
        Me.btnCopyDatabases.Image = My.Resources.Images.information_16
        Me.btnCopyDatabases.Location = New System.Drawing.Point(331, 257)
        Me.btnCopyDatabases.Name = "btnCopyDatabases"
        Me.btnCopyDatabases.Size = New System.Drawing.Size(129, 23)
        Me.btnCopyDatabases.TabIndex = 1
        Me.btnCopyDatabases.Text = "Sugerir nombres"
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Image = My.Resources.Images.information_16
        Me.btnCopy.Location = New System.Drawing.Point(467, 298)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(75, 23)
        Me.btnCopy.TabIndex = 2
        Me.btnCopy.Text = "&Copiar"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = My.Resources.Images.cancel_16
        Me.btnCancel.Location = New System.Drawing.Point(548, 298)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancelar"
        '
        'xCNC210010
        '
        Me.AllowGenericDocumentation = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(657, 424)
        Me.Name = "xCNC210010"
        Me.Text = "Creación del nuevo proyecto de trabajo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ctrlCreateProject As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.CreateProjectXtraUserControl
    Friend WithEvents btnCopyDatabases As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopy As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace

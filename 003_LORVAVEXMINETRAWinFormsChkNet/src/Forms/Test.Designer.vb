Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Test
    Inherits DevExpress.XtraEditors.XtraForm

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
        Me.simpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.layoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.UpdateProductsXtraUserControl1 = New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.UpdateProductsXtraUserControl()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.layoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.layoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.layoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.layoutControl.SuspendLayout()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.layoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.layoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'simpleButton
        '
        Me.simpleButton.Location = New System.Drawing.Point(12, 250)
        Me.simpleButton.Name = "simpleButton"
        Me.simpleButton.Size = New System.Drawing.Size(560, 22)
        Me.simpleButton.StyleController = Me.layoutControl
        Me.simpleButton.TabIndex = 0
        Me.simpleButton.Text = "Asistente de actualización"
        '
        'layoutControl
        '
        Me.layoutControl.Controls.Add(Me.UpdateProductsXtraUserControl1)
        Me.layoutControl.Controls.Add(Me.simpleButton)
        Me.layoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.layoutControl.Location = New System.Drawing.Point(0, 0)
        Me.layoutControl.Name = "layoutControl"
        Me.layoutControl.Root = Me.Root
        Me.layoutControl.Size = New System.Drawing.Size(584, 284)
        Me.layoutControl.TabIndex = 1
        Me.layoutControl.Text = "layoutControl"
        '
        'UpdateProductsXtraUserControl1
        '
        Me.UpdateProductsXtraUserControl1.Location = New System.Drawing.Point(12, 12)
        Me.UpdateProductsXtraUserControl1.Name = "UpdateProductsXtraUserControl1"
        Me.UpdateProductsXtraUserControl1.Size = New System.Drawing.Size(560, 234)
        Me.UpdateProductsXtraUserControl1.TabIndex = 4
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.layoutControlItem1, Me.layoutControlItem2})
        Me.Root.Name = "Root"
        Me.Root.Size = New System.Drawing.Size(584, 284)
        Me.Root.TextVisible = False
        '
        'layoutControlItem1
        '
        Me.layoutControlItem1.Control = Me.simpleButton
        Me.layoutControlItem1.Location = New System.Drawing.Point(0, 238)
        Me.layoutControlItem1.Name = "layoutControlItem1"
        Me.layoutControlItem1.Size = New System.Drawing.Size(564, 26)
        Me.layoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.layoutControlItem1.TextVisible = False
        '
        'layoutControlItem2
        '
        Me.layoutControlItem2.Control = Me.UpdateProductsXtraUserControl1
        Me.layoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.layoutControlItem2.Name = "layoutControlItem2"
        Me.layoutControlItem2.Size = New System.Drawing.Size(564, 238)
        Me.layoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.layoutControlItem2.TextVisible = False
        '
        'Test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 284)
        Me.Controls.Add(Me.layoutControl)
        Me.Name = "Test"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Test"
        CType(Me.layoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.layoutControl.ResumeLayout(False)
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.layoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.layoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents simpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents layoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents UpdateProductsXtraUserControl1 As Controls.UpdateProductsXtraUserControl
    Friend WithEvents Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents layoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents layoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
End Class
End Namespace

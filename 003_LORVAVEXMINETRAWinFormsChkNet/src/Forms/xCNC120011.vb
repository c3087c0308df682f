' Shows the projects tied to a validated license in a ribbon dialog and returns the one the user
' picks. When the license control raises LicenseValidated, projects are fetched through the
' license service proxy by serial key and bound to the grid, and the selection group is shown.
' Clicking the bar button or double-clicking the grid stores the focused row in ProjectInfo and
' closes with DialogResult.OK. Both handlers use bEnableEvents as a reentrancy guard and restore
' it, the cursor and the status message in Finally.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars

Namespace Forms
Public Class xCNC120011

    Inherits eBookGeneralRibbonForm
    Public Sub New()
        MyBase.New
        InitializeComponent()
    End Sub

#Region "Propiedades"
    ''' <summary>
    ''' Filled by Navigate from the focused grid row before the dialog closes with OK.
    ''' </summary>
    Public Property ProjectInfo As EntityObjects.CLS_ProjectInfo
    Private Sub ValidatedLicenseEvent(ByVal sender As Object, ByVal e As EventArgs) Handles ValidateLicenseControl1.LicenseValidated
        If Not bEnableEvents Then Exit Sub
        ' Cleared so events raised during the slow service call are ignored, and restored in
        ' Finally even if the call fails.
        bEnableEvents = False
        Try
            Me.Cursor = Cursors.WaitCursor
            If (ValidateLicenseControl1.LicenseInfo IsNot Nothing) Then
                Me.SetProgramMessage(Resources.LabelStrings.MsgBuscandoProyectos)
                ' Unbinding first keeps the old list from showing if GetProjects throws.
                Me.GridControl1.DataSource = Nothing
                Dim projectList As List(Of EntityObjects.CLS_ProjectInfo) = Me.ValidateLicenseControl1.LicenseServiceProxy.GetProjects(Me.ValidateLicenseControl1.LicenseInfo.SerialKey)
                Me.GridControl1.DataSource = projectList
                Me.GridView1.BestFitColumns()
                ' Reveals the project group only after a successful load.
                Me.LayoutControlGroup2.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Always
            Else
                MessageBox.Show(chk_net.Resources.LabelStrings.MsgNoLicenciaProyectos)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(chk_net.Resources.LabelStrings.MsgBuscandoProyectosException, ex.Message))
        Finally
            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub Navigate(sender As Object, e As ItemClickEventArgs) Handles BarButtonItem1.ItemClick
        If Not bEnableEvents Then Exit Sub
        bEnableEvents = False
        Try
            Me.Cursor = Cursors.WaitCursor
            ' With no focused row this is Nothing, and the dialog stays open.
            Me.ProjectInfo = Me.GridView1.GetFocusedRow
            ' Exit Sub inside Try still runs Finally, so the guard and cursor are restored.
            If Me.ProjectInfo Is Nothing Then Exit Sub
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(String.Format(chk_net.Resources.LabelStrings.MsgSeleccionandoProyectoException, ex.Message))
        Finally
            Me.SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
            bEnableEvents = True
        End Try
    End Sub

    Private Sub GridControl1_DoubleClick(sender As Object, e As EventArgs) Handles GridControl1.DoubleClick
        ' PerformClick raises ItemClick, so a double-click goes through Navigate and its guard.
        Me.BarButtonItem1.PerformClick()
    End Sub

#End Region

End Class
End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Namespace App

    ''' <summary>The library dialogs that pick a project by licence: CC120010, CC130010 and xCNC120011.</summary>
    <Collection("003 screens")>
    Public Class LibraryDialogsTests

        <Fact>
        Public Sub ProjectByLicenceKeyFindsNoProjectForARefusedKey()
            Dim bound As Object = "unset"
            Dim indicator As DevExpress.XtraLayout.Utils.LayoutVisibility
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New LORVAVEX.MINETRA.WinForms.Chk_Net.CC120010)
                            dialog.slkUserName.Text = "1234-5678-9012-3456"
                            Screens.Pump()
                            bound = dialog.gridControlProject.DataSource
                            indicator = dialog.LayoutControlItem1.Visibility
                        End Sub)
            Assert.Null(bound)
            Assert.Equal(DevExpress.XtraLayout.Utils.LayoutVisibility.Never, indicator)
        End Sub

        <Fact>
        Public Sub ProjectByLicenceKeyShowsTheProjectNames()
            Dim name As Object = Nothing
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New LORVAVEX.MINETRA.WinForms.Chk_Net.CC120010)
                            ' The licence server refuses every key: the grid gets the projects a valid key lists.
                            dialog.gridControlProject.DataSource = New List(Of CLS_ProjectInfo) From {ProjectManagerTests.Project()}
                            name = dialog.gridViewProject.GetRowCellValue(0, dialog.GridColumn1)
                        End Sub)
            Assert.Equal("Demo", name)
        End Sub

        <Fact>
        Public Sub LibraryImportReportsThatTheLicenceServiceGivesNoCategories()
            Screens.Run(Sub() Screens.Show(New LORVAVEX.MINETRA.WinForms.Chk_Net.CC130010 With {.LicenseInfo = ProjectManagerTests.Licence}))
            Assert.True(Screens.SawText("categorías de bibliotecas"), String.Join(" | ", Screens.Seen))
        End Sub

        <Fact>
        Public Sub ImportPageTakesTheLibrarysProjectAndStopsWhereTheServerCannotBeReached()
            Dim name As String = Nothing, passDatabase As String = Nothing, stage As Object = Nothing
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New CC130010 With {.LicenseInfo = ProjectManagerTests.Licence})
                            ' The licence server gives no libraries: the project of one is put into the grid as its page would show it.
                            dialog.MasterDetailGridControl.DataSource = New List(Of LicenseService.CLS_ProjectInfo) From {New LicenseService.CLS_ProjectInfo With {.Id = 4, .Name = "Biblioteca"}}
                            dialog.ImportLibraryWizardControl.SelectedPage = dialog.MasterDetailWizardPage
                            Screens.ClickNext(dialog.ImportLibraryWizardControl)
                            dialog.CreateProjectXtraUserControl.ProjectCodeTextEdit.Text = "BIB"
                            Screens.ClickNext(dialog.ImportLibraryWizardControl)
                            name = dialog.CreateProjectXtraUserControl.ProjectNameTextEdit.Text
                            passDatabase = dialog.CreateProjectXtraUserControl.PassDatabaseTextEdit.Text
                            ' The progress page's grid, bound to the import's steps as its page commit binds it.
                            dialog.LibraryProgressGridControl.DataSource = New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project().ImportLibraryProgressTable
                            stage = dialog.LibraryProgressGridView.GetRowCellValue(0, dialog.StageGridColumn)
                        End Sub)
            Assert.Equal("Biblioteca", name)
            Assert.StartsWith("ABCDPass", passDatabase)
            Assert.True(Screens.SawText("Snix_Connect"), String.Join(" | ", Screens.Seen))
            Assert.Equal("Creando Password.mdf", stage)
        End Sub

        <Fact>
        Public Sub SelectProjectShowsTheProjectsOfTheCheckedLicence()
            Dim shownBefore As Boolean = True, cells As Object() = Nothing
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New xCNC120011)
                            shownBefore = dialog.GridControl1.Visible
                            ' The licence server refuses every licence: the grid gets the projects a checked licence lists.
                            dialog.GridControl1.DataSource = New List(Of CLS_ProjectInfo) From {ProjectManagerTests.Project()}
                            cells = {dialog.colProjectID, dialog.GridColumn1, dialog.colProyectoID}.Select(Function(c) dialog.GridView1.GetRowCellValue(0, c)).ToArray()
                        End Sub)
            Assert.False(shownBefore)
            Assert.Equal(New Object() {11, "Demo", "DEMO"}, cells)
        End Sub

        <Fact>
        Public Sub SelectProjectStaysOpenWhenTheLicenceListsNoProject()
            Dim result As DialogResult = DialogResult.None, open As Boolean
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New xCNC120011)
                            dialog.GridControl1.DataSource = New List(Of CLS_ProjectInfo)
                            dialog.BarButtonItem1.PerformClick()
                            Screens.Pump()
                            result = dialog.DialogResult
                            open = dialog.Visible AndAlso Not dialog.IsDisposed
                        End Sub)
            Assert.NotEqual(DialogResult.OK, result)
            Assert.True(open)
        End Sub

    End Class

End Namespace

Imports LORVAVEX.MINETRA.WinForms.Chk_Net

Namespace App

    ''' <summary>The library import wizard (CC130010), its import page opened behind the licence check.</summary>
    <Collection("003 screens")>
    Public Class LibraryImportTests

        <Fact>
        Public Sub ImportPageTakesTheLibrarysProjectAndReachesTheLicenceLimit()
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
            Assert.True(Screens.SawText("Se alcanzó el número máximo de proyectos de la licencia."), String.Join(" | ", Screens.Seen))
            Assert.Equal("Creando Password.mdf", stage)
        End Sub

    End Class

End Namespace

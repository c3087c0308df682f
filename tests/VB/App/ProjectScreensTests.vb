Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Namespace App

    ''' <summary>The project screens the project manager opens, each opened as it opens them.</summary>
    <Collection("003 screens")>
    Public Class ProjectScreensTests

        <Fact>
        Public Sub NewProjectWizardTakesNameAndCodeAndMovesToTheDatabases()
            Dim pageAfter As Object = Nothing, wanted As Object = Nothing, passDatabase As String = Nothing, password As String = Nothing, fits As Boolean
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC230010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            Screens.ClickNext(wizard.WizardControl)
                            wizard.ProjectNameTextEdit.Text = "Nuevo"
                            wizard.ProjectCodeTextEdit.Text = "NUEVO"
                            Screens.ClickNext(wizard.WizardControl)
                            pageAfter = wizard.WizardControl.SelectedPage
                            wanted = wizard.WizardPage2
                            Dim databases = wizard.CreateProjectXtraUserControl1
                            passDatabase = databases.PassDatabaseTextEdit.Text
                            password = databases.PasswordTextEdit.Text
                            fits = databases.eBookDatabaseTextEdit.Bottom <= databases.LayoutControl1.ClientSize.Height
                        End Sub)
            Assert.Same(wanted, pageAfter)
            Assert.StartsWith("ABCDPass", passDatabase)
            Assert.Equal("cons", password)
            Assert.True(fits)
        End Sub

        <Fact>
        Public Sub NewProjectWizardsAdministratorPageReadsTheConfigurationTheCreationSaved()
            Dim saved = New CLS_Project().GetConnectionStringsObject(ProjectManagerTests.Project())
            saved.Save()
            Dim read As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99 = Nothing
            Try
                Screens.Run(Sub()
                                Dim wizard = Screens.Show(New xCNC230010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                                wizard.WizardControl.SelectedPage = wizard.WizardPage6
                                Screens.ClickNext(wizard.WizardControl)
                                read = LORVAVEX.PROCNASA.GLOBAL.CONFIG
                            End Sub)
            Finally
                IO.File.Delete(saved.FileName)
            End Try
            Assert.Equal("Demo", read.ProjectName)
            Assert.Equal("DemoPass", read.DbPass)
        End Sub

        <Fact>
        Public Sub SuggestNamesAndCopyReportThatTheServerCannotBeReached()
            Dim reachable As Boolean, suggested As String = Nothing
            Screens.Run(Sub()
                            Dim dialog As New xCNC210010 With {.LicenseInfo = ProjectManagerTests.Licence, .SourceProjectInfo = ProjectManagerTests.Project(), .LicenseServiceProxy = New CLS_LicenseServiceProxy}
                            dialog.GetNewProjectDefaultDatabase()
                            dialog.SuggestDatabaseNames()
                            Screens.Show(dialog)
                            reachable = dialog.ctrlCreateProject.LayoutControl1.DisplayRectangle.Contains(dialog.ctrlCreateProject.eBookDatabaseTextEdit.Bounds)
                            dialog.ctrlCreateProject.ProjectNameTextEdit.Text = "Copia"
                            dialog.ctrlCreateProject.ProjectCodeTextEdit.Text = "COPIA"
                            dialog.ctrlCreateProject.ServerTextEdit.Text = "127.0.0.1"
                            dialog.ctrlCreateProject.PasswordTextEdit.Text = "clave"
                            dialog.btnCopyDatabases.PerformClick()
                            Screens.Pump()
                            suggested = String.Join(" | ", Screens.Seen) : Screens.Seen.Clear()
                            Screens.Reply = DialogResult.Yes
                            dialog.btnCopy.PerformClick()
                            Screens.Pump()
                        End Sub)
            Assert.True(reachable)
            Assert.Contains("Ocurrió un error: Snix_Connect", suggested)
            Assert.DoesNotContain("es correcta", suggested)
            Assert.True(Screens.SawText("Ocurrió un error: Snix_Connect"), String.Join(" | ", Screens.Seen))
            Assert.DoesNotContain("xFrmProgress", Screens.Seen)
        End Sub

        <Fact>
        Public Sub RestoreWizardStaysOnTheDatabasesPageWhenTheyCannotBeRestored()
            Dim pageAfter As Object = Nothing, wanted As Object = Nothing
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC260010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            Screens.ClickNext(wizard.RestoreDatabaseWizardControl)
                            Screens.ClickNext(wizard.RestoreDatabaseWizardControl)
                            pageAfter = wizard.RestoreDatabaseWizardControl.SelectedPage
                            wanted = wizard.SelectDatabasesWizardPage
                        End Sub)
            Assert.Same(wanted, pageAfter)
            Assert.True(Screens.SawText("Indique el servidor"), String.Join(" | ", Screens.Seen))
        End Sub

    End Class

End Namespace

Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.PROCNASA.BackgroundTask

Namespace App

    ''' <summary>The DbMinetra setup wizard (xCNC300010) that the start runs before the project manager.</summary>
    <Collection("003 screens")>
    Public Class DbMinetraSetupTests

        <Fact>
        Public Sub SetupStaysOnTheConnectionPageWhenTheDatabaseServerCannotBeReached()
            Dim pageAfter As Object = Nothing, wanted As Object = Nothing
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC300010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            Screens.ClickNext(wizard.WizardControl1)
                            Screens.ClickNext(wizard.WizardControl1)
                            wizard.TextEditServidor.Text = "127.0.0.1"
                            wizard.TextEditDatabase.Text = "DbMinetra"
                            wizard.TextEditUsuario.Text = "sa"
                            wizard.TextEditPassword.Text = "clave"
                            Screens.ClickNext(wizard.WizardControl1)
                            Screens.PumpUntil(Function() Screens.SawText("Ocurrió ua Falla"), 150)
                            Screens.Pump()
                            pageAfter = wizard.WizardControl1.SelectedPage
                            wanted = wizard.WizardPage1
                        End Sub)
            Assert.True(Screens.SawText("Ingrese PassWord"), String.Join(" | ", Screens.Seen))
            Assert.True(Screens.SawText("Ocurrió ua Falla"), String.Join(" | ", Screens.Seen))
            Assert.Same(wanted, pageAfter)
        End Sub

        <Fact>
        Public Sub SetupKeepsTheDbMinetraConnectionWhereTheStartReadsIt()
            Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
            Try
                Call New LORVAVEX.PROCNASA.BusinessLayer.CLS_ConfigCorp("CORP", folder) With {.DbMinetraServer = "otro"}.Save()
                Call New LORVAVEX.PROCNASA.BusinessLayer.CLS_ConfigCorp("My_MINETRA", folder) With {.DbMinetraServer = "127.0.0.1", .DbMinetraDataBase = "DbMinetra"}.Save()
                Dim kept As New LORVAVEX.PROCNASA.BusinessLayer.CLS_ConfigCorp("My_MINETRA", folder), other As New LORVAVEX.PROCNASA.BusinessLayer.CLS_ConfigCorp("CORP", folder)
                kept.Read()
                other.Read()
                Assert.Equal("127.0.0.1", kept.DbMinetraServer)
                Assert.Equal("DbMinetra", kept.DbMinetraDataBase)
                Assert.Equal("otro", other.DbMinetraServer)
            Finally
                If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
            End Try
        End Sub

        ' Past the connection page the wizard needs SQL Server (the DbMinetra database, the super-user): these tests go
        ' to the later pages as the wizard does after them.

        <Fact>
        Public Sub MigrationReportsWhyItCannotReadAProjectAndFreesItsButtons()
            Dim enabled As Boolean
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC300010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            wizard.WizardControl1.SelectedPage = wizard.WizardPage7
                            Dim migrate = wizard.MigrateProjectsXtraUserControl1
                            Screens.PumpUntil(Function() migrate.SimpleButton2.Enabled)
                            ' The licence server's stand-in refuses the licence's projects: the test lists one, as the server would.
                            Dim projects = DirectCast(migrate.GetType().GetMethod("ConverToDataTable", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(migrate, New Object() {New List(Of CLS_ProjectInfo) From {ProjectManagerTests.Project()}}), DataTable)
                            projects.Rows(0)("Migrate") = True
                            migrate.SimpleButton1.Enabled = True
                            Screens.Reply = DialogResult.Yes
                            migrate.SimpleButton1.PerformClick()
                            Screens.PumpUntil(Function() Screens.SawText("Error al leer el proyecto"))
                            Screens.Pump()
                            enabled = migrate.SimpleButton1.Enabled AndAlso migrate.SimpleButton2.Enabled
                        End Sub)
            Assert.True(Screens.SawText("Ocurrió un error en el proceso: Error al leer el proyecto"), String.Join(" | ", Screens.Seen))
            Assert.True(enabled)
        End Sub

        <Fact>
        Public Sub MigrationKeepsItsButtonsDisabledUntilTheWritingPassStops()
            Dim enabledWhileWriting As Boolean = True, enabledAfter As Boolean
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC300010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            wizard.WizardControl1.SelectedPage = wizard.WizardPage7
                            Dim migrate = wizard.MigrateProjectsXtraUserControl1, field = Function(name As String) migrate.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
                            Screens.PumpUntil(Function() migrate.SimpleButton2.Enabled)
                            ' Without SQL Server the read pass stops at DbMinetra: the test queues a project and ends the pass as it would.
                            Dim projects = DirectCast(migrate.GetType().GetMethod("ConverToDataTable", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(migrate, New Object() {New List(Of CLS_ProjectInfo) From {ProjectManagerTests.Project()}}), DataTable)
                            field("dtTmpProjects").SetValue(migrate, projects.Copy())
                            Dim import = DirectCast(field("LoadingImportBackground").GetValue(migrate), CLS_BackgroundCallBack)
                            Dim relations = DirectCast(field("LoadingRelationsBackground").GetValue(migrate), CLS_BackgroundCallBack)
                            import.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = LORVAVEX.PROCNASA.[GLOBAL].UpdateProgressProject})
                            import.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = LORVAVEX.PROCNASA.[GLOBAL].UpdateProgressStop})
                            ' The writing pass waits for this thread to report its start: a click now would empty its tables.
                            enabledWhileWriting = migrate.SimpleButton1.Enabled OrElse migrate.SimpleButton2.Enabled
                            Screens.PumpUntil(Function() Not relations.ThreadToRun.IsAlive)
                            Screens.Pump()
                            enabledAfter = migrate.SimpleButton1.Enabled AndAlso migrate.SimpleButton2.Enabled
                        End Sub)
            Assert.False(enabledWhileWriting)
            Assert.True(enabledAfter, String.Join(" | ", Screens.Seen))
        End Sub

        <Fact>
        Public Sub MigrationPassesOnAUserRowItCannotReadSoTheProjectIsNotQueued()
            Dim failure As Exception = Nothing
            Screens.Run(Sub()
                            Dim migrate As New LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.MigrateProjectsXtraUserControl
                            ' Without SQL Server the read pass stops at DbMinetra: the test gives the users' loader the tables it reads,
                            ' a project's user row without Iniciales.
                            Dim central As New DataTable, users As New DataTable
                            central.Columns.Add("Iniciales") : central.Columns.Add("Email")
                            users.Columns.Add("Iniciales") : users.Columns.Add("Email")
                            users.Rows.Add(DBNull.Value, "ana@x.mx")
                            migrate.GetType().GetField("dtTmpUsersSegDbMinetra", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(migrate, central)
                            Try
                                migrate.GetType().GetMethod("LoadingImportProject_Users", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(migrate, New Object() {users})
                            Catch ex As TargetInvocationException
                                failure = ex.InnerException
                            End Try
                        End Sub)
            ' The project's Catch, which skips queueing it, is reached only if the failure leaves the loader.
            Assert.IsType(Of InvalidCastException)(failure)
            Assert.True(Screens.SawText("Ocurrió un error al leer los usuarios"), String.Join(" | ", Screens.Seen))
        End Sub

        <Fact>
        Public Sub ProductUpdatesReadTheLicencesProjectsFromDbMinetra()
            Dim serial As String = Nothing
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC300010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            wizard.WizardControl1.SelectedPage = wizard.WizardPage8
                            Screens.PumpUntil(Function() Screens.SawText("No fue posible consultar la informacion."))
                            serial = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.LicenseSerial
                        End Sub)
            Assert.Equal(ProjectManagerTests.Licence.SerialKey, serial)
            Assert.DoesNotContain("Object reference", Screens.Seen.First(Function(s) s.StartsWith("No fue posible consultar la informacion.")))
        End Sub

        <Fact>
        Public Sub ProductUpdatesLoadAgainWhenThePageIsEnteredAgain()
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC300010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            wizard.WizardControl1.SelectedPage = wizard.WizardPage8
                            Dim update = wizard.UpdateProductsXtraUserControl1, field = Function(name As String) update.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
                            Dim callBack = DirectCast(field("_backgroundCallBack").GetValue(update), CLS_BackgroundCallBack)
                            Screens.PumpUntil(Function() Not callBack.ThreadToRun.IsAlive)
                            ' Without SQL Server the load stops at the projects: the test gives it the tables it fetches, and its Draw joins them.
                            Dim data = DirectCast(field("_dataSet").GetValue(update), DataSet)
                            field("_dtSourceData").SetValue(update, data.Tables.Add("dtSource"))
                            field("_dtSourceDetail").SetValue(update, data.Tables.Add("dtDetail"))
                            data.Tables(0).Columns.Add("Serial") : data.Tables(1).Columns.Add("SerialProduct")
                            callBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Draw"})
                            Screens.Seen.Clear()
                            wizard.WizardControl1.SelectedPage = wizard.CompletionWizardPage2
                            wizard.WizardControl1.SelectedPage = wizard.WizardPage8
                            Screens.PumpUntil(Function() Not callBack.ThreadToRun.IsAlive)
                        End Sub)
            Assert.True(Screens.SawText("No fue posible consultar la informacion."), String.Join(" | ", Screens.Seen))
        End Sub

    End Class

End Namespace

Imports System.Reflection
Imports LORVAVEX.MINETRA.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Namespace App

    ''' <summary>Products and satellites: the window, installing a satellite into a project, its key and the security code.</summary>
    <Collection("003 screens")>
    Public Class SatelliteScreensTests

        Private Shared Sub RaiseClick(ByVal item As DevExpress.XtraEditors.Repository.RepositoryItem)
            GetType(DevExpress.XtraEditors.Repository.RepositoryItem).GetMethod("RaiseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(item, New Object() {Nothing, EventArgs.Empty})
            Screens.Pump()
        End Sub

        <Fact>
        Public Sub ProductsWindowReportsThatItCannotReachTheProductsServer()
            Screens.Run(Sub()
                            ' The project manager reads the project's configuration before it opens the window.
                            LORVAVEX.PROCNASA.[GLOBAL].CONFIG = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(ProjectManagerTests.Project())
                            Screens.OnOpen(Of xCNC100014)(Sub(window)
                                                              Screens.Activate(window)
                                                              Screens.PumpUntil(Function() Screens.Seen.Count > 1, 150)
                                                          End Sub)
                            Call New xCNC100014 With {.Project = ProjectManagerTests.Project(), .LicenseServiceProxy = New CLS_LicenseServiceProxy}.ShowDialog()
                            LORVAVEX.PROCNASA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99()
                        End Sub)
            Assert.True(Screens.SawText("No se detectó una conexión a Internet."), String.Join(" | ", Screens.Seen))
        End Sub

        Private Shared Function OpenSatellites() As LORVAVEX.MINETRA.WinForms.Chk_Net.Controls.InstallSatellitesXtraUserControl
            LORVAVEX.PROCNASA.[GLOBAL].CONFIG = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(ProjectManagerTests.Project())
            Dim satellites = Screens.Show(New xCNC100013 With {.Project = ProjectManagerTests.Project(), .LicenseServiceProxy = New CLS_LicenseServiceProxy}).InstallSatellitesXtraUserControl1
            ' As the control lists the satellites after an uninstall.
            satellites.GCContent.DataSource = CLS_AppExtAssemblyInfo.GetAssemblies()
            Screens.Pump()
            Return satellites
        End Function

        <Fact>
        Public Sub InstallListsTheAuditaNETSatellite()
            Dim listed As Object = Nothing
            Screens.Run(Sub()
                            Dim satellites = OpenSatellites()
                            listed = satellites.LdContent.GetFocusedRowCellValue(satellites.LcFileName)
                            LORVAVEX.PROCNASA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99()
                        End Sub)
            Assert.Equal("LORVAVEX.MINETRA.Satelites.AuditaNET.Core.CLS_AuditaNETAssemblyStructure", listed)
        End Sub

        <Fact>
        Public Sub InstallAsksForTheSatellitesKeyAndInstallsItIntoTheProject()
            Screens.Run(Sub()
                            Screens.OnOpen(Of xCNC250010)(Sub(dialog)
                                                              dialog.RadioGroup1.SelectedIndex = 0
                                                              dialog.AcceptSimpleButton.PerformClick()
                                                          End Sub)
                            RaiseClick(OpenSatellites().RepositoryItemMemoEdit2)
                            LORVAVEX.PROCNASA.[GLOBAL].CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99()
                        End Sub)
            Assert.Contains("xCNC250010", Screens.Seen)
            Assert.False(Screens.SawText("It was not possible to load the Assembly Object Istance."), String.Join(" | ", Screens.Seen))
        End Sub

        <Fact>
        Public Sub InstallWizardShowsEachCheckAndStepInItsRow()
            Dim connection As String = Nothing, search As String = Nothing
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC270010 With {.ProyectInfo = ProjectManagerTests.Project(), .SatelliteName = "AuditaNET", .SatelliteVersion = "4.0.0.8"})
                            Dim checks = DirectCast(wizard.GridControl2.DataSource, DataTable)
                            Screens.ClickNext(wizard.CHK_NET_UpdatesWizardControl)
                            WaitForVerification(wizard)
                            connection = CStr(checks.Rows(0)("Mensaje"))
                            ' With no internet the verification stops at the connection check and keeps Next off: the user goes on unverified, as the wizard asks.
                            wizard.WizardPage3.AllowNext = True
                            Screens.Reply = DialogResult.Yes
                            Screens.ClickNext(wizard.CHK_NET_UpdatesWizardControl)
                            Dim steps = DirectCast(wizard.GridControl1.DataSource, DataTable)
                            Screens.PumpUntil(Function() steps.Rows(0)("Mensaje").ToString().StartsWith("Error"))
                            search = CStr(steps.Rows(0)("Mensaje"))
                        End Sub)
            Assert.Equal("No hay conexión a Internet", connection)
            Assert.Equal("Error en proceso: No hay conexión a Internet", search)
            Assert.False(Screens.SawText("Cannot find column") OrElse Screens.SawText("Path cannot"), String.Join(" | ", Screens.Seen))
        End Sub

        Private Shared Sub WaitForVerification(ByVal wizard As xCNC270010)
            Dim installer = DirectCast(GetType(xCNC270010).GetField("Installer", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(wizard), LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_SatelliteInstaller)
            Screens.PumpUntil(Function() installer.CallBack.ThreadToRun IsNot Nothing AndAlso Not installer.CallBack.ThreadToRun.IsAlive)
        End Sub

        <Fact>
        Public Sub InstallWizardStopsTheVerificationAtTheFailedConnectionCheck()
            Dim messages As String() = Nothing
            Screens.Run(Sub()
                            Dim wizard = Screens.Show(New xCNC270010 With {.ProyectInfo = ProjectManagerTests.Project(), .SatelliteName = "AuditaNET", .SatelliteVersion = "4.0.0.8"})
                            Dim checks = DirectCast(wizard.GridControl2.DataSource, DataTable)
                            Screens.ClickNext(wizard.CHK_NET_UpdatesWizardControl)
                            WaitForVerification(wizard)
                            messages = checks.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Mensaje"))).ToArray()
                        End Sub)
            Assert.Equal(New String() {"No hay conexión a Internet", "", "", "", ""}, messages)
        End Sub

        <Fact>
        Public Sub SerialKeyDialogRefusesAKeyTheLicenceServerDoesNotAccept()
            Dim closedWith As DialogResult = DialogResult.None
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New xCNC240010 With {.ProgramCode = "AuditaNET", .ProjectId = 11, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            dialog.ValidateSatelliteSerialKeyXtraUserControl.txtSerialKey.Text = "1234 5678 9012 3456"
                            Screens.Pump()
                            dialog.btnRegisterKey.PerformClick()
                            closedWith = dialog.DialogResult
                        End Sub)
            Assert.True(Screens.SawText("Número de serie no es válido"), String.Join(" | ", Screens.Seen))
            Assert.NotEqual(DialogResult.OK, closedWith)
        End Sub

        <Fact>
        Public Sub SecurityCodeIsSentToTheLicenceServerWhichRefusesIt()
            Dim closedWith As DialogResult = DialogResult.None
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New xCNC200010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            dialog.SecurityCodeXtraUserControl1.txtroña2.Text = ProjectManagerTests.Licence.SecurityCode
                            dialog.btnAccept.PerformClick()
                            closedWith = dialog.DialogResult
                        End Sub)
            Assert.NotEqual(DialogResult.OK, closedWith)
            Assert.True(Screens.SawText("rechaza la solicitud"), String.Join(" | ", Screens.Seen))
        End Sub

        <Fact>
        Public Sub SecurityCodeRecoveryIsSentByEnviarClaveToTheLicenceServerWhichRefusesIt()
            Dim closedWith As DialogResult = DialogResult.None
            Screens.Run(Sub()
                            Dim dialog = Screens.Show(New xCNC170010 With {.LicenseInfo = ProjectManagerTests.Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy})
                            dialog.txEnviarClave.PerformClick()
                            closedWith = dialog.DialogResult
                        End Sub)
            Assert.True(Screens.SawText("Problema al recuperar los códigos de seguridad"), String.Join(" | ", Screens.Seen))
            Assert.NotEqual(DialogResult.OK, closedWith)
        End Sub

    End Class

End Namespace

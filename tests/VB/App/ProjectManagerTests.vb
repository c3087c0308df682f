Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms

Namespace App

    ''' <summary>
    ''' The project manager window (xCNC180010) as the start leaves it behind the licence check, and the screens it opens.
    ''' The licence server refuses everything, so the test puts a project of the licence into the grid itself.
    ''' </summary>
    <Collection("003 screens")>
    Public Class ProjectManagerTests

        Friend Shared ReadOnly Licence As New CLS_LicenseInfo With {.Id = 7, .ClientId = 3, .SerialKey = "ABCDEFGHI-JKLMNOPQR", .SecurityCode = "clave", .Email = "admin@example.com", .ExpirationDate = Date.Today.AddYears(1)}

        Friend Shared Function Project() As CLS_ProjectInfo
            Return New CLS_ProjectInfo With {.Id = 11, .ClientId = 3, .ConfigurationName = "Demo", .ProjectKey = "DEMO", .Exe_Version = "5.2.2.6", .LicenseSerial = Licence.SerialKey,
                                             .PasswordServer = "127.0.0.1", .PasswordUser = "sa", .PasswordPassword = "clave", .PasswordDatabase = "DemoPass",
                                             .EstuderServer = "127.0.0.1", .EstuderUser = "sa", .EstuderPassword = "clave", .EstuderDatabase = "DemoEstuder",
                                             .EbookServer = "127.0.0.1", .EbookUser = "sa", .EbookPassword = "clave", .EbookDatabase = "DemoEbook"}
        End Function

        Private Shared Function OpenProjectManager() As xCNC180010
            Dim window = Screens.Show(New xCNC180010 With {.LicenseInfo = Licence, .UserLogin = "admin", .LicenseServiceProxy = New CLS_LicenseServiceProxy, .AdminMode = True})
            window.GridControl1.DataSource = New List(Of CLS_ProjectInfo) From {Project()}
            Screens.Pump()
            Return window
        End Function

        <Fact>
        Public Sub OpensWithTheLicencesProjectsAndOffersTheFirstProject()
            Dim rows As Integer = -1
            Screens.Run(Sub()
                            Dim window = Screens.Show(New xCNC180010 With {.LicenseInfo = Licence, .LicenseServiceProxy = New CLS_LicenseServiceProxy, .AdminMode = True})
                            rows = window.GridView1.RowCount
                        End Sub)
            Assert.Equal(0, rows)
            Assert.True(Screens.SawText("¿Desea crear un nuevo proyecto en esta estación?"), String.Join(" | ", Screens.Seen))
        End Sub

        <Fact>
        Public Sub ProjectGridShowsEachProjectsNameKeyAndCreationDate()
            Dim cells As Object() = Nothing
            Screens.Run(Sub()
                            Dim window = OpenProjectManager()
                            cells = {window.GridColumn1, window.GridColumn3, window.GridColumn5}.Select(Function(c) window.GridView1.GetRowCellValue(0, c)).ToArray()
                        End Sub)
            Assert.Equal(New Object() {"Demo", "DEMO", Date.MinValue}, cells)
        End Sub

        <Fact>
        Public Sub ViewConfigurationOpensTheProjectsConfiguration()
            Dim shown As CLS_ProjectInfo = Nothing
            Screens.Run(Sub()
                            Screens.OnOpen(Of xCNC190010)(Sub(dialog) shown = dialog.ProjectInfo)
                            OpenProjectManager().ODVerConfiguracion.PerformClick()
                        End Sub)
            Assert.Contains("xCNC190010", Screens.Seen)
            Assert.Equal("Demo", shown.ConfigurationName)
        End Sub

        <Fact>
        Public Sub NewProjectIsRefusedWhenTheLicenceAllowsNoMoreProjects()
            Screens.Run(Sub() OpenProjectManager().ODCrearNueva.PerformClick())
            Assert.True(Screens.SawText("No tiene licencia para crear un nuevo proyecto"), String.Join(" | ", Screens.Seen))
            Assert.DoesNotContain("xCNC230010", Screens.Seen)
        End Sub

        <Fact>
        Public Sub CopyProjectIsRefusedWhenTheLicenceAllowsNoMoreProjects()
            Screens.Run(Sub()
                            Dim window = OpenProjectManager()
                            Screens.Reply = DialogResult.Yes
                            window.ODEliminarDatabases.PerformClick()
                        End Sub)
            Assert.True(Screens.SawText("Se actualizará el proyecto Demo"), String.Join(" | ", Screens.Seen))
            Assert.True(Screens.SawText("No tiene licencia para crear un nuevo proyecto"), String.Join(" | ", Screens.Seen))
            Assert.DoesNotContain("xCNC210010", Screens.Seen)
        End Sub

        <Fact>
        Public Sub RestoreAndCreateOpensTheRestoreWizard()
            Screens.Run(Sub() OpenProjectManager().ODActualizarDB.PerformClick())
            Assert.Contains("xCNC260010", Screens.Seen)
        End Sub

        <Fact>
        Public Sub ProductsAndSatellitesNeedTheProjectsDatabases()
            Screens.Run(Sub() OpenProjectManager().BarButtonItem3.PerformClick())
            Assert.True(Screens.SawText("No se puede conectar con las bases de datos del siguiente proyecto"), String.Join(" | ", Screens.Seen))
            Assert.DoesNotContain("xCNC100014", Screens.Seen)
        End Sub

    End Class

End Namespace

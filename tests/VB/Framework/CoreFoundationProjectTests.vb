Imports System.IO
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Framework

    ''' <summary>CoreFoundation's CLS_Project: the projects file of this machine and a project's connection settings.</summary>
    <Collection("ProjectsFile")>
    Public Class CoreFoundationProjectTests
        Implements IDisposable

        Private ReadOnly ProjectsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, LORVAVEX.PROCNASA.[GLOBAL].PATH_USERS)

        Public Sub New()
            If File.Exists(ProjectsFile) Then File.Delete(ProjectsFile)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If File.Exists(ProjectsFile) Then File.Delete(ProjectsFile)
        End Sub

        Private Shared Function SampleProject(ByVal Id As Integer) As CLS_ProjectInfo
            Return New CLS_ProjectInfo With {.Id = Id, .ProjectKey = "P" & Id, .ConfigurationName = "Proyecto " & Id,
                .EbookServer = "srv", .EbookUser = "u", .EbookPassword = "p", .EbookDatabase = "Book" & Id,
                .EstuderServer = "srv", .EstuderUser = "u", .EstuderPassword = "p", .EstuderDatabase = "Estuder" & Id,
                .PasswordServer = "srv", .PasswordUser = "u", .PasswordPassword = "p", .PasswordDatabase = "Pass" & Id,
                .LicenseObjectId = "obj", .LicenseSerial = "ABCDEFGHI-ABCDEFGHI"}
        End Function

        <Fact>
        Public Sub NoProjectsFileGivesNothing()
            Assert.Null(New CLS_Project().DeserializeProjects())
        End Sub

        <Fact>
        Public Sub EmptyUserConnectsWithTheWindowsAccount()
            Dim Project As CLS_ProjectInfo = SampleProject(3)
            Project.EbookUser = String.Empty

            Dim Config = New CLS_Project().GetConnectionStringsObject(Project)

            Assert.Contains("Integrated Security=True", Config.SystemConnectionString)
            Assert.Contains("User ID=u", Config.PassConnectionString)
            Assert.Equal("Book3", Config.DbSystem)
            Assert.Equal("3", Config.ProjectCode)
        End Sub

        <Fact>
        Public Sub ConfigurationWithoutLoginIsInvalidUnlessWindowsAuthentication()
            Dim Project As CLS_ProjectInfo = SampleProject(4)
            Project.EstuderUser = String.Empty
            Project.EbookDatabase = "Book4"

            Assert.False(New CLS_Project().ConfigurationIsValid(Project, False))
            Project.EbookDatabase = String.Empty
            Assert.False(New CLS_Project().ConfigurationIsValid(Project, True))
        End Sub

        <Fact>
        Public Sub DbMinetraScriptsCreateOnlyTheTablesThatAreMissing()
            For Each Script As String In {LORVAVEX.PROCNASA.Classes.UsersSchema.DBMINETRA_DATABASE, CLS_ProjectSchema.MinetraSchema}
                Assert.Equal(Regex.Matches(Script, "CREATE TABLE").Count, Regex.Matches(Script, "IF OBJECT_ID\(N'([\w.]+)', N'U'\) IS NULL\s+CREATE TABLE \1 ").Count)
            Next
        End Sub

        <Fact>
        Public Sub PassDatabaseAdministratorHasTheGroupPuestoAndAdditionalDataTheMigrationReads()
            Dim Script As String = LORVAVEX.PROCNASA.Classes.UsersSchema.PASS_DATABASE
            Assert.Contains("INSERT INTO BOTS.GRUPOS (NombreGrupo) VALUES ('ADMINISTRADORES');", Script)
            Assert.Contains("INSERT INTO BOTS.PUESTOS (NombrePuesto) VALUES ('ADMINISTRADOR');", Script)
            Assert.Contains("IDGRUPO, IDPUESTO) VALUES ('admin', '', 'ADM', 1, 1);", Script)
            Assert.Contains("(IdUsuario, Documento, Firma, Clave) VALUES (SCOPE_IDENTITY(), '', '', '');", Script)
        End Sub

    End Class

End Namespace

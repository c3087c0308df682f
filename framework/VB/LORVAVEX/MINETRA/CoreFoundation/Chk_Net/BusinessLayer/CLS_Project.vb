Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' A project's three databases (Pass = users, Estuder = client configuration, eBook = books):
    ''' their connection settings, creation, structure verification, backup and the licence kept
    ''' with them; the list of projects of this machine (an encrypted file) and of the company
    ''' (the DbMinetra database).
    ''' </summary>
    Public Class CLS_Project

#Region " Connection settings "

        ''' <summary>
        ''' The configuration of the project: server and login of its Pass database, the three
        ''' database names and connection strings (Windows authentication when the user is empty).
        ''' </summary>
        Public Function GetConnectionStringsObject(ByVal Project As CLS_ProjectInfo) As CLS_Config99
            If Project Is Nothing Then
                Throw New ArgumentNullException("Project", "No es un objeto de proyecto válido")
            End If
            Dim Config As New CLS_Config99()
            With Config
                .Server = Project.PasswordServer
                .Username = Project.PasswordUser
                .Password = Project.PasswordPassword
                .DbSystem = Project.EbookDatabase
                .DbPass = Project.PasswordDatabase
                .DbEstuder = Project.EstuderDatabase
                .SystemConnectionString = BuildConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
                .PassConnectionString = BuildConnectionString(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.PasswordDatabase)
                .EstuderConnectionString = BuildConnectionString(Project.EstuderServer, Project.EstuderUser, Project.EstuderPassword, Project.EstuderDatabase)
                .CONN_STRING_SIST = .EstuderConnectionString
                .CONN_STRING_PASS = .PassConnectionString
                .CONN_STRING_BOOK = .SystemConnectionString
                .ProjectCode = Project.Id.ToString()
                .ProjectName = Project.ConfigurationName
                .LicenseCode = Project.IdSerial.ToString()
                .LicenseSerial = Project.LicenseSerial
                .LicenseObjectId = Project.LicenseObjectId
            End With
            Return Config
        End Function

        ''' <summary>
        ''' True when the project names its server and its three databases, has a login unless
        ''' Windows authentication is asked for, and each server lets the login in.
        ''' </summary>
        Public Function ConfigurationIsValid(ByVal Project As CLS_ProjectInfo, ByVal WindowsAuth As Boolean) As Boolean
            If Project Is Nothing Then Return False
            For Each Db As CLS_SQLConnectionInfo In GetDatabases(Project)
                If String.IsNullOrEmpty(Db.Server) OrElse String.IsNullOrEmpty(Db.Database) Then Return False
                If Not WindowsAuth AndAlso String.IsNullOrEmpty(Db.User) Then Return False
            Next
            For Each Db As CLS_SQLConnectionInfo In GetDatabases(Project)
                If Not PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(Db.GetConnectionString("master")) Then Return False
            Next
            Return True
        End Function

        ''' <summary>Opens each of the three databases; throws naming the first that does not open.</summary>
        Public Function VerifyConnectionToProjectDatabases(ByVal Project As CLS_ProjectInfo) As Boolean
            If Project Is Nothing Then
                Throw New ArgumentNullException("Project", "No es un objeto de proyecto válido")
            End If
            For Each Db As CLS_SQLConnectionInfo In GetDatabases(Project)
                If Not PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(Db.GetConnectionString()) Then
                    Throw New Exception(String.Format("No se puede conectar a la base de datos [{0}] en el servidor [{1}].", Db.Database, Db.Server))
                End If
            Next
            Return True
        End Function

        Private Shared Function GetDatabases(ByVal Project As CLS_ProjectInfo) As CLS_SQLConnectionInfo()
            Return {New CLS_SQLConnectionInfo(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.PasswordDatabase),
                    New CLS_SQLConnectionInfo(Project.EstuderServer, Project.EstuderUser, Project.EstuderPassword, Project.EstuderDatabase),
                    New CLS_SQLConnectionInfo(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)}
        End Function

#End Region

#Region " Creation and structure "

        Public Function CreatePassDatabase(ByVal Project As CLS_ProjectInfo) As Boolean
            CreateDatabase(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.PasswordDatabase)
            Return PassDatabaseVerification(BuildConnectionString(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.PasswordDatabase))
        End Function

        Public Function CreateEstuderDatabase(ByVal Project As CLS_ProjectInfo) As Boolean
            CreateDatabase(Project.EstuderServer, Project.EstuderUser, Project.EstuderPassword, Project.EstuderDatabase)
            Return EstuderDatabaseVerification(BuildConnectionString(Project.EstuderServer, Project.EstuderUser, Project.EstuderPassword, Project.EstuderDatabase))
        End Function

        Public Function CreateEbookDatabase(ByVal Project As CLS_ProjectInfo) As Boolean
            CreateDatabase(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
            Return EbookDatabaseVerification(BuildConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase))
        End Function

        ''' <summary>Lays the users' tables (PROCNASA's UsersSchema) when the database lacks them, and the installer's backup procedures.</summary>
        Public Function PassDatabaseVerification(ByVal ConnectionString As String) As Boolean
            If IsDBNull(ExecuteScalar(ConnectionString, "SELECT OBJECT_ID(N'BOTS.USUARIOS', N'U')")) Then
                ExecuteNonQuery(ConnectionString, PROCNASA.Classes.UsersSchema.PASS_DATABASE)
            End If
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.BackupProcedures)
            Return True
        End Function

        Public Function EstuderDatabaseVerification(ByVal ConnectionString As String) As Boolean
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.EstuderSchema)
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.BackupProcedures)
            Return True
        End Function

        Public Function EbookDatabaseVerification(ByVal ConnectionString As String) As Boolean
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.EbookSchema)
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.BackupProcedures)
            Return True
        End Function

        ''' <summary>After the books are verified, lays again any common eBook table still missing.</summary>
        Public Function FinaleBookVerificationStruct(ByVal ConnectionString As String) As Boolean
            Return EbookDatabaseVerification(ConnectionString)
        End Function

        Public Function VerifyPasswordsDatabaseSchema(ByVal Config As CLS_Config99) As Boolean
            Return PassDatabaseVerification(Config.PassConnectionString)
        End Function

        Public Function VerifyPasswordsDatabaseSchema(ByVal Project As CLS_ProjectInfo) As Boolean
            Return VerifyPasswordsDatabaseSchema(GetConnectionStringsObject(Project))
        End Function

        Public Function VerifyEstuderDatabaseSchema(ByVal Config As CLS_Config99) As Boolean
            Return EstuderDatabaseVerification(Config.EstuderConnectionString)
        End Function

        Public Function VerifyEstuderDatabaseSchema(ByVal Project As CLS_ProjectInfo) As Boolean
            Return VerifyEstuderDatabaseSchema(GetConnectionStringsObject(Project))
        End Function

        Public Function VerifyEbookDatabaseSchema(ByVal Config As CLS_Config99) As Boolean
            Return EbookDatabaseVerification(Config.SystemConnectionString)
        End Function

        Public Function VerifyEbookDatabaseSchema(ByVal Project As CLS_ProjectInfo) As Boolean
            Return VerifyEbookDatabaseSchema(GetConnectionStringsObject(Project))
        End Function

#End Region

#Region " Backup "

        ''' <summary>Backs up the three databases to the server's default backup folder.</summary>
        Public Function BackupProject(ByVal Config As CLS_Config99) As Boolean
            Dim Stamp As String = Now.ToString("yyyyMMdd_HHmmss")
            For Each ConnectionString As String In {Config.SystemConnectionString, Config.PassConnectionString, Config.EstuderConnectionString}
                ExecuteNonQuery(ConnectionString,
                                "DECLARE @Database SYSNAME = DB_NAME(); DECLARE @File NVARCHAR(400) = @Database + N'_' + @Stamp + N'.bak'; BACKUP DATABASE @Database TO DISK = @File WITH INIT;",
                                "@Stamp", Stamp)
            Next
            Return True
        End Function

        Public Function BackupProject(ByVal Server As String, ByVal User As String, ByVal Password As String,
                                      ByVal EbookDatabase As String, ByVal PassDatabase As String, ByVal EstuderDatabase As String) As Boolean
            Return BackupProject(GetConnectionStringsObject(SameServerProject(Server, User, Password, EbookDatabase, PassDatabase, EstuderDatabase)))
        End Function

        ''' <summary>True when the login may back up each of the three databases.</summary>
        Public Function BackupCanBeDone(ByVal Server As String, ByVal User As String, ByVal Password As String,
                                        ByVal EbookDatabase As String, ByVal PassDatabase As String, ByVal EstuderDatabase As String) As Boolean
            Dim Master As String = BuildConnectionString(Server, User, Password, "master")
            For Each Database As String In {EbookDatabase, PassDatabase, EstuderDatabase}
                Dim Allowed As Object = ExecuteScalar(Master, "SELECT HAS_PERMS_BY_NAME(@Database, N'DATABASE', N'BACKUP DATABASE')", "@Database", Database)
                If IsDBNull(Allowed) OrElse Allowed Is Nothing OrElse CInt(Allowed) <> 1 Then Return False
            Next
            Return True
        End Function

        Private Shared Function SameServerProject(ByVal Server As String, ByVal User As String, ByVal Password As String,
                                                  ByVal EbookDatabase As String, ByVal PassDatabase As String, ByVal EstuderDatabase As String) As CLS_ProjectInfo
            Return New CLS_ProjectInfo With {
                .PasswordServer = Server, .PasswordUser = User, .PasswordPassword = Password, .PasswordDatabase = PassDatabase,
                .EstuderServer = Server, .EstuderUser = User, .EstuderPassword = Password, .EstuderDatabase = EstuderDatabase,
                .EbookServer = Server, .EbookUser = User, .EbookPassword = Password, .EbookDatabase = EbookDatabase}
        End Function

#End Region

#Region " Licence "

        ''' <summary>
        ''' Keeps in the project's eBook database the licence the licence server gave for it, so the
        ''' project's programs know it without asking the server.
        ''' </summary>
        Public Function SaveLicenseToLocalServer(ByVal Project As CLS_ProjectInfo, ByVal LicenseInfo As CLS_LicenseInfo) As Boolean
            If Project Is Nothing OrElse LicenseInfo Is Nothing Then
                Throw New Exception("No existe el objeto de licencia asociado al proyecto.")
            End If
            Dim ConnectionString As String = GetConnectionStringsObject(Project).SystemConnectionString
            EbookDatabaseVerification(ConnectionString)
            ExecuteNonQuery(ConnectionString,
"DELETE FROM dbo.ProjectLicense WHERE ProjectId = @ProjectId;
INSERT INTO dbo.ProjectLicense (ProjectId, ProjectKey, ConfigurationName, LicenseId, ClientId, SerialKey, LicenseKey, MaximumProjects, MaximumUsers, ExpirationDate)
VALUES (@ProjectId, @ProjectKey, @ConfigurationName, @LicenseId, @ClientId, @SerialKey, @LicenseKey, @MaximumProjects, @MaximumUsers, @ExpirationDate);",
                "@ProjectId", Project.Id, "@ProjectKey", Project.ProjectKey, "@ConfigurationName", Project.ConfigurationName,
                "@LicenseId", LicenseInfo.Id, "@ClientId", LicenseInfo.ClientId, "@SerialKey", LicenseInfo.SerialKey, "@LicenseKey", LicenseInfo.LicenseKey,
                "@MaximumProjects", LicenseInfo.MaximumProjects, "@MaximumUsers", LicenseInfo.MaximumUsers,
                "@ExpirationDate", If(LicenseInfo.ExpirationDate = Date.MinValue, CObj(Nothing), LicenseInfo.ExpirationDate))
            Return True
        End Function

#End Region

#Region " Projects of this machine "

        Private Shared ReadOnly LocalColumns As String() = {
            "IdProject", "ProjectKey", "ConfigName", "EbookDB", "EbookPassword", "EbookServer", "EbookUser",
            "EstuderDB", "EstuderPassword", "EstuderServer", "EstuderUser",
            "CredentialDB", "CredentialPassword", "CredentialServer", "CredentialUser", "LicenseObjectId", "LicenseSerial"}

        Private Shared ReadOnly Property ProjectsFile As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, [GLOBAL].PATH_USERS)
            End Get
        End Property

        ''' <summary>Writes the projects to this machine's projects file, every value encrypted.</summary>
        Public Sub SerializeProjects(ByVal Projects As List(Of CLS_ProjectInfo))
            Using Data As New DataSet("Projects")
                Dim Table As DataTable = Data.Tables.Add("Project")
                For Each Column As String In LocalColumns
                    Table.Columns.Add(Column, GetType(String))
                Next
                For Each Project As CLS_ProjectInfo In Projects
                    Dim Values As String() = {
                        Project.Id.ToString(), Project.ProjectKey, Project.ConfigurationName,
                        Project.EbookDatabase, Project.EbookPassword, Project.EbookServer, Project.EbookUser,
                        Project.EstuderDatabase, Project.EstuderPassword, Project.EstuderServer, Project.EstuderUser,
                        Project.PasswordDatabase, Project.PasswordPassword, Project.PasswordServer, Project.PasswordUser,
                        Project.LicenseObjectId, Project.LicenseSerial}
                    Table.Rows.Add(Values.Select(Function(Value) CObj(CLS_Encryption.Encrypt(If(Value, String.Empty)))).ToArray())
                Next
                Directory.CreateDirectory(Path.GetDirectoryName(ProjectsFile))
                Data.WriteXml(ProjectsFile)
            End Using
        End Sub

        ''' <summary>The projects of this machine's projects file; Nothing when there are none.</summary>
        Public Function DeserializeProjects() As List(Of CLS_ProjectInfo)
            If Not File.Exists(ProjectsFile) Then Return Nothing
            Using Data As New DataSet("Projects")
                Data.ReadXml(ProjectsFile)
                If Data.Tables.Count = 0 OrElse Data.Tables(0).Rows.Count = 0 Then Return Nothing
                Dim Projects As New List(Of CLS_ProjectInfo)
                For Each Row As DataRow In Data.Tables(0).Rows
                    Dim Value = Function(Column As String) If(Row.Table.Columns.Contains(Column) AndAlso Not IsDBNull(Row(Column)),
                                                              CLS_Encryption.Decrypt(CStr(Row(Column)).Trim()), String.Empty)
                    Dim Id As String = Value("IdProject")
                    Projects.Add(New CLS_ProjectInfo With {
                        .Id = If(String.IsNullOrEmpty(Id), 0, CInt(Id)), .ProjectKey = Value("ProjectKey"), .ConfigurationName = Value("ConfigName"),
                        .EbookDatabase = Value("EbookDB"), .EbookPassword = Value("EbookPassword"), .EbookServer = Value("EbookServer"), .EbookUser = Value("EbookUser"),
                        .EstuderDatabase = Value("EstuderDB"), .EstuderPassword = Value("EstuderPassword"), .EstuderServer = Value("EstuderServer"), .EstuderUser = Value("EstuderUser"),
                        .PasswordDatabase = Value("CredentialDB"), .PasswordPassword = Value("CredentialPassword"), .PasswordServer = Value("CredentialServer"), .PasswordUser = Value("CredentialUser"),
                        .LicenseObjectId = Value("LicenseObjectId"), .LicenseSerial = Value("LicenseSerial")})
                Next
                Return Projects
            End Using
        End Function

        ''' <summary>The project of this machine's projects file with that Id; Nothing when it is not there.</summary>
        Public Function GetProjectFromSys(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Dim Projects As List(Of CLS_ProjectInfo) = DeserializeProjects()
            If Projects Is Nothing Then Return Nothing
            Return Projects.Find(Function(Project) Project.Id = ProjectId)
        End Function

#End Region

#Region " Projects of the company (DbMinetra) "

        Private Shared ReadOnly MinetraColumns As String() = {
            "Id", "ClientId", "ConfigurationName", "CreationDate", "ProjectKey",
            "EbookServer", "EbookUser", "EbookPassword", "EbookDatabase", "EstuderServer", "EstuderUser", "EstuderPassword", "EstuderDatabase",
            "PasswordServer", "PasswordUser", "PasswordPassword", "PasswordDatabase", "Exe_Version", "IdSerial", "LicenseObjectId", "LicenseSerial"}

        ''' <summary>Creates the DbMinetra database named by the project's Minetra settings: users and projects.</summary>
        Public Function CreateDbMinetraDatabase(ByVal Project As CLS_ProjectInfo) As Boolean
            CreateDatabase(Project.MinetraServer, Project.MinetraUser, Project.MinetraPassword, Project.MinetraDatabase)
            Dim ConnectionString As String = BuildConnectionString(Project.MinetraServer, Project.MinetraUser, Project.MinetraPassword, Project.MinetraDatabase)
            ExecuteNonQuery(ConnectionString, PROCNASA.Classes.UsersSchema.DBMINETRA_DATABASE)
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.MinetraSchema)
            Return True
        End Function

        ''' <summary>The licence's projects kept in DbMinetra, one row per project.</summary>
        Public Function GetProjectsTable(ByVal LicenseSerial As String) As DataTable
            Return ExecuteDataTable([GLOBAL].CONFIG_CORP.DbMinetraConnectionString,
                                    "SELECT * FROM dbo.Projects WHERE LicenseSerial = @LicenseSerial ORDER BY Consecutivo", "@LicenseSerial", LicenseSerial)
        End Function

        Public Function GetProjects(ByVal LicenseSerial As String) As List(Of CLS_ProjectInfo)
            Return (From Row As DataRow In GetProjectsTable(LicenseSerial).Rows Select GetEntityObject(Row)).ToList()
        End Function

        ''' <summary>A project from a row whose columns bear the names of CLS_ProjectInfo's properties.</summary>
        Public Function GetEntityObject(ByVal Row As DataRow) As CLS_ProjectInfo
            If Row Is Nothing Then Return Nothing
            Dim Project As New CLS_ProjectInfo()
            For Each Column As DataColumn In Row.Table.Columns
                Dim Member As Reflection.PropertyInfo = GetType(CLS_ProjectInfo).GetProperty(Column.ColumnName)
                If Member IsNot Nothing AndAlso Member.CanWrite AndAlso Not IsDBNull(Row(Column)) Then
                    Member.SetValue(Project, Convert.ChangeType(Row(Column), Member.PropertyType))
                End If
            Next
            Return Project
        End Function

        ''' <summary>Adds the project to DbMinetra (the one its Minetra settings name) and returns its Consecutivo.</summary>
        Public Function SaveProjectsLocal(ByVal Project As CLS_ProjectInfo, ByVal LicenseSerial As String) As Integer
            Dim ConnectionString As String = BuildConnectionString(Project.MinetraServer, Project.MinetraUser, Project.MinetraPassword, Project.MinetraDatabase)
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.MinetraSchema)
            Dim Parameters As New List(Of Object)
            For Each Column As String In MinetraColumns
                Parameters.Add("@" & Column)
                Dim Value As Object = If(Column = "LicenseSerial", LicenseSerial, GetType(CLS_ProjectInfo).GetProperty(Column).GetValue(Project))
                Parameters.Add(If(TypeOf Value Is Date AndAlso CDate(Value) = Date.MinValue, Nothing, Value))
            Next
            Return CInt(ExecuteScalar(ConnectionString,
                String.Format("INSERT INTO dbo.Projects ({0}) VALUES ({1}); SELECT CAST(SCOPE_IDENTITY() AS INT);",
                              String.Join(", ", MinetraColumns), String.Join(", ", MinetraColumns.Select(Function(Column) "@" & Column))),
                Parameters.ToArray()))
        End Function

        ''' <summary>Tells the licence server the version the project now runs.</summary>
        Public Function SaveProjectsWS(ByVal Project As CLS_ProjectInfo) As Boolean
            Return New CLS_LicenseServiceProxy().UpdateProjectVersion(Project)
        End Function

#End Region

    End Class

End Namespace

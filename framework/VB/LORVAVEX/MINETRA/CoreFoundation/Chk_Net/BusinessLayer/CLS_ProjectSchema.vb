Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The tables of a project's Estuder and eBook databases and of DbMinetra that the framework's
    ''' own classes read and write. Each script only adds what is missing, so it serves both to
    ''' create a database and to verify an existing one. The users' tables are PROCNASA's
    ''' (UsersSchema); the books are laid by the eBook book verification.
    ''' </summary>
    Friend NotInheritable Class CLS_ProjectSchema

        Private Sub New()
        End Sub

        ''' <summary>Estuder database: the client configuration (one row) and the product version.</summary>
        Friend Const EstuderSchema As String =
"IF OBJECT_ID(N'dbo.ClientConfiguration', N'U') IS NULL
    CREATE TABLE dbo.ClientConfiguration (Id INT NOT NULL PRIMARY KEY DEFAULT 1, ClientName NVARCHAR(200) NULL,
        AdministratorEmail NVARCHAR(500) NULL, SmtpServer NVARCHAR(200) NULL, SmtpPort INT NOT NULL DEFAULT 25,
        SmtpLogin NVARCHAR(200) NULL, SmtpPass NVARCHAR(200) NULL, SmtpSSL BIT NOT NULL DEFAULT 0,
        ProxyServer NVARCHAR(200) NULL, ProxyPort INT NOT NULL DEFAULT 0, ProxyLogin NVARCHAR(100) NULL,
        ProxyPass NVARCHAR(100) NULL, ProxyDomain NVARCHAR(100) NULL, BackupNotification BIT NOT NULL DEFAULT 0,
        BackupFrecuency INT NOT NULL DEFAULT 0, OptionTypeId INT NOT NULL DEFAULT 0);
IF NOT EXISTS (SELECT 1 FROM dbo.ClientConfiguration)
    INSERT INTO dbo.ClientConfiguration (Id) VALUES (1);
IF OBJECT_ID(N'dbo.ProductInfo', N'U') IS NULL
    CREATE TABLE dbo.ProductInfo (Id INT NOT NULL PRIMARY KEY DEFAULT 1, EstuderVersion NVARCHAR(50) NULL, UpdateDate DATETIME NOT NULL DEFAULT GETDATE());"

        ''' <summary>eBook (System) database: the satellites installed and the licence of the project.</summary>
        Friend Const EbookSchema As String =
"IF OBJECT_ID(N'dbo.Satellite', N'U') IS NULL
    CREATE TABLE dbo.Satellite (ProgramCode NVARCHAR(100) NOT NULL PRIMARY KEY, Version NVARCHAR(50) NULL,
        SerialKey NVARCHAR(100) NULL, CreationDate DATETIME NOT NULL DEFAULT GETDATE(), ExpirationDate DATETIME NULL);
IF OBJECT_ID(N'dbo.ProjectLicense', N'U') IS NULL
    CREATE TABLE dbo.ProjectLicense (ProjectId INT NOT NULL PRIMARY KEY, ProjectKey NVARCHAR(50) NULL, ConfigurationName NVARCHAR(200) NULL,
        LicenseId INT NOT NULL, ClientId INT NOT NULL, SerialKey NVARCHAR(50) NULL, LicenseKey NVARCHAR(200) NULL,
        MaximumProjects INT NOT NULL, MaximumUsers INT NOT NULL, ExpirationDate DATETIME NULL, SavedDate DATETIME NOT NULL DEFAULT GETDATE());"

        ''' <summary>
        ''' Each of the three databases: the procedures that the satellite installer (CLS_ProductsProcess)
        ''' calls before it backs the project up: whether the login may back the database up, whether the
        ''' server runs on the program's machine, and the size in KB of the last backup of a type
        ''' (1 full, 2 differential, 3 log) or, with none, of the data (second result).
        ''' </summary>
        Friend Const BackupProcedures As String =
"IF OBJECT_ID(N'dbo.USP_HasBackupPermission', N'P') IS NULL
    EXEC(N'CREATE PROCEDURE dbo.USP_HasBackupPermission AS
        SELECT 1 AS HasPermission WHERE HAS_PERMS_BY_NAME(DB_NAME(), N''DATABASE'', N''BACKUP DATABASE'') = 1;');
IF OBJECT_ID(N'dbo.USP_Is_Local_DB', N'P') IS NULL
    EXEC(N'CREATE PROCEDURE dbo.USP_Is_Local_DB AS
        SELECT CASE WHEN CAST(SERVERPROPERTY(''MachineName'') AS NVARCHAR(128)) = HOST_NAME() THEN 1 ELSE 0 END;');
IF OBJECT_ID(N'dbo.USP_CheckSizeBackup', N'P') IS NULL
    EXEC(N'CREATE PROCEDURE dbo.USP_CheckSizeBackup @BackupType INT = 1 AS
    BEGIN
        DECLARE @Type CHAR(1) = CHOOSE(@BackupType, ''D'', ''I'', ''L'');
        DECLARE @Last TABLE (LastBackupDate DATETIME, LastBackupSize BIGINT);
        INSERT INTO @Last SELECT TOP (1) backup_finish_date, CAST(backup_size / 1024 AS BIGINT) FROM msdb.dbo.backupset
            WHERE database_name = DB_NAME() AND type = @Type ORDER BY backup_finish_date DESC;
        SELECT LastBackupDate, LastBackupSize FROM @Last;
        SELECT ISNULL((SELECT LastBackupSize FROM @Last),
            (SELECT SUM(CAST(FILEPROPERTY(name, ''SpaceUsed'') AS BIGINT)) * 8 FROM sys.database_files WHERE type = 0)) AS LastBackupSize;
    END');"

        ''' <summary>
        ''' DbMinetra (corporate) database: the projects and the licences of the company, and the products
        ''' installed in each project, under the names the product updates (UpdateProductsXtraUserControl)
        ''' read: a project's Id also as Serial and SerialProject, its version as RevisionProject and its key
        ''' as NameKeyProduct; a product's project as SerialProject and SerialProduct, its name as
        ''' RevisionProject and its version as SatelliteRevision.
        ''' </summary>
        Friend Const MinetraSchema As String =
"IF OBJECT_ID(N'dbo.Projects', N'U') IS NULL
    CREATE TABLE dbo.Projects (Consecutivo INT IDENTITY(1,1) PRIMARY KEY, Id INT NOT NULL, ClientId INT NOT NULL,
        ConfigurationName NVARCHAR(200) NULL, CreationDate DATETIME NULL, ProjectKey NVARCHAR(50) NULL,
        EbookServer NVARCHAR(200) NULL, EbookUser NVARCHAR(100) NULL, EbookPassword NVARCHAR(100) NULL, EbookDatabase NVARCHAR(128) NULL,
        EstuderServer NVARCHAR(200) NULL, EstuderUser NVARCHAR(100) NULL, EstuderPassword NVARCHAR(100) NULL, EstuderDatabase NVARCHAR(128) NULL,
        PasswordServer NVARCHAR(200) NULL, PasswordUser NVARCHAR(100) NULL, PasswordPassword NVARCHAR(100) NULL, PasswordDatabase NVARCHAR(128) NULL,
        Exe_Version NVARCHAR(50) NULL, IdSerial INT NOT NULL, LicenseObjectId NVARCHAR(200) NULL, LicenseSerial NVARCHAR(50) NULL,
        Serial AS Id, SerialProject AS Id, RevisionProject AS Exe_Version, NameKeyProduct AS ProjectKey);
IF OBJECT_ID(N'dbo.Products', N'U') IS NULL
    CREATE TABLE dbo.Products (Id INT IDENTITY(1,1) PRIMARY KEY, SerialProject INT NOT NULL, SerialProduct AS SerialProject,
        RevisionProject NVARCHAR(255) NOT NULL, SatelliteRevision NVARCHAR(50) NULL, StartDateLicense DATETIME NULL, EndDateLicense DATETIME NULL);
IF OBJECT_ID(N'dbo.Licenses', N'U') IS NULL
    CREATE TABLE dbo.Licenses (SerialKey NVARCHAR(50) NOT NULL PRIMARY KEY, LicenseId INT NOT NULL, ClientId INT NOT NULL,
        LicenseKey NVARCHAR(200) NULL, Email NVARCHAR(200) NULL, MaximumProjects INT NOT NULL, MaximumUsers INT NOT NULL,
        ExpirationDate DATETIME NULL, SavedDate DATETIME NOT NULL DEFAULT GETDATE());"

    End Class

End Namespace

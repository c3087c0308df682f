Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>
    ''' The tables of users (schema BOTS) that CLS_USUARIO, CLS_GROUP, CLS_PUESTO and CLS_DBMINETRA read
    ''' and write: PASS_DATABASE for a project's Pass database, DBMINETRA_DATABASE for the corporate
    ''' database; each runs as one batch. Passwords (CONTRASEÑA) are stored as Funciones.Codifica_ gives them.
    ''' A Pass database starts with the administrator (CLS_USUARIO.ADM_), whose password is empty, in the group and
    ''' puesto that the DbMinetra migration reserves, with empty additional data. A table already there is kept.
    ''' </summary>
    Public NotInheritable Class UsersSchema

        Private Sub New()
        End Sub

        Private Const TABLES As String =
"IF OBJECT_ID(N'BOTS.PUESTOS', N'U') IS NULL CREATE TABLE BOTS.PUESTOS (IdPuesto INT IDENTITY(1,1) PRIMARY KEY, NombrePuesto NVARCHAR(100) NOT NULL, Active BIT NOT NULL DEFAULT 1{0});
IF OBJECT_ID(N'BOTS.USUARIOS', N'U') IS NULL CREATE TABLE BOTS.USUARIOS (ID INT IDENTITY(1,1) PRIMARY KEY, LOGIN NVARCHAR(50) NOT NULL, [CONTRASEÑA] NVARCHAR(256) NOT NULL,
    INICIALES NVARCHAR(20) NOT NULL, NOMBRE NVARCHAR(200) NULL, EMAIL NVARCHAR(200) NULL, IDGRUPO INT NULL, IDPUESTO INT NULL,
    ACTIVO BIT NOT NULL DEFAULT 1{0});
IF OBJECT_ID(N'BOTS.USUARIOS_ADD', N'U') IS NULL CREATE TABLE BOTS.USUARIOS_ADD (IdUsuario INT NOT NULL PRIMARY KEY REFERENCES BOTS.USUARIOS(ID), Documento NVARCHAR(400) NULL,
    Firma NVARCHAR(400) NULL, Clave NVARCHAR(400) NULL);"

        Public Shared ReadOnly PASS_DATABASE As String =
"IF SCHEMA_ID('BOTS') IS NULL EXEC('CREATE SCHEMA BOTS');" & vbCrLf &
"CREATE TABLE BOTS.GRUPOS (IdGroup INT IDENTITY(1,1) PRIMARY KEY, NombreGrupo NVARCHAR(100) NOT NULL);" & vbCrLf &
String.Format(TABLES, String.Empty) & vbCrLf &
"INSERT INTO BOTS.GRUPOS (NombreGrupo) VALUES ('ADMINISTRADORES');" & vbCrLf &
"INSERT INTO BOTS.PUESTOS (NombrePuesto) VALUES ('ADMINISTRADOR');" & vbCrLf &
"INSERT INTO BOTS.USUARIOS (LOGIN, [CONTRASEÑA], INICIALES, IDGRUPO, IDPUESTO) VALUES ('admin', '', 'ADM', 1, 1);" & vbCrLf &
"INSERT INTO BOTS.USUARIOS_ADD (IdUsuario, Documento, Firma, Clave) VALUES (SCOPE_IDENTITY(), '', '', '');"

        Public Shared ReadOnly DBMINETRA_DATABASE As String =
"IF SCHEMA_ID('BOTS') IS NULL EXEC('CREATE SCHEMA BOTS');" & vbCrLf &
"IF OBJECT_ID(N'BOTS.GRUPOS', N'U') IS NULL CREATE TABLE BOTS.GRUPOS (IdGroup INT IDENTITY(1,1) PRIMARY KEY, NombreGrupo NVARCHAR(100) NOT NULL, ProjectId INT NULL, LicenseSerial NVARCHAR(100) NULL);" & vbCrLf &
String.Format(TABLES, ", LicenseSerial NVARCHAR(100) NULL") & vbCrLf &
"IF OBJECT_ID(N'BOTS.RELACION_IMPORT', N'U') IS NULL CREATE TABLE BOTS.RELACION_IMPORT (Id INT IDENTITY(1,1) PRIMARY KEY, Iniciales NVARCHAR(20) NOT NULL, IdUsuario INT NOT NULL, IdGroup INT NOT NULL,
    IdUsuarioDbMinetra INT NOT NULL, ProjectId INT NOT NULL, LicenseSerial NVARCHAR(100) NULL);"

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>
    ''' Las tablas propias del motor de libros: el catálogo de libros y plantillas (Book_Template), sus campos
    ''' (Book_Template_Fields) y los libros internos (reportes, botones, subconjuntos, adjuntos, tableros,
    ''' cubos, tablas de ayuda, plantillas de correo, filtros, ensamblados instalados, productos) y el menú de los satélites (NIVMEN00). Cada tabla se crea
    ''' sólo si no existe.
    ''' </summary>
    Public NotInheritable Class CLS_BookSchema

        Private Sub New()
        End Sub

        Public Const Script As String = "
IF OBJECT_ID(N'dbo.Book_Template', N'U') IS NULL
CREATE TABLE dbo.Book_Template (
    IDTEMPLATE INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    BOOK_NAME NVARCHAR(255) NULL,
    DESCRIPTION NVARCHAR(500) NULL,
    VERSION NVARCHAR(50) NULL,
    PARENT_TEMPLATE INT NULL,
    BOOK_ID INT NULL,
    HEADER_TABLE NVARCHAR(128) NULL,
    DETAIL_TABLE NVARCHAR(128) NULL,
    STATUS INT NOT NULL DEFAULT 0,
    INITIAL_FOLIO INT NOT NULL DEFAULT 1,
    ACTUAL_FOLIO INT NOT NULL DEFAULT 1,
    LAST_USER NVARCHAR(50) NULL,
    IS_FOR_MODULE BIT NOT NULL DEFAULT 0,
    ASSEMBLY_NAME NVARCHAR(255) NULL,
    DTCreated DATETIME NOT NULL DEFAULT GETDATE(),
    DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.Book_Template_Fields', N'U') IS NULL
CREATE TABLE dbo.Book_Template_Fields (
    IDFIELD INT IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IDTEMPLATE INT NOT NULL,
    FieldName NVARCHAR(128) NOT NULL,
    Description NVARCHAR(255) NULL,
    FieldType NVARCHAR(100) NULL,
    SectionType NCHAR(1) NOT NULL DEFAULT 'E',
    Length INT NULL, Width INT NULL, Coord_X INT NULL, Coord_Y INT NULL, TabIndex INT NULL,
    Hide BIT NOT NULL DEFAULT 0, Read_Only BIT NOT NULL DEFAULT 0, Letter NVARCHAR(10) NULL,
    isMandatory BIT NOT NULL DEFAULT 0, isPassword BIT NOT NULL DEFAULT 0,
    Documentation NVARCHAR(MAX) NULL, DefaultValue NVARCHAR(255) NULL, DisplayFormat NVARCHAR(50) NULL,
    HelpId INT NULL, BaseField INT NULL);
IF OBJECT_ID(N'dbo.ebk_Report', N'U') IS NULL
CREATE TABLE dbo.ebk_Report (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Name NVARCHAR(255) NOT NULL,
    Description NVARCHAR(500) NULL, SQLStatement NVARCHAR(MAX) NULL, ReportType INT NOT NULL DEFAULT 0,
    ActualizarPorChk BIT NOT NULL DEFAULT 0, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_ReportQuestion', N'U') IS NULL
CREATE TABLE dbo.ebk_ReportQuestion (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, ReportId INT NOT NULL,
    FilterName NVARCHAR(255) NULL, FilterPrompt NVARCHAR(255) NULL, FieldType NVARCHAR(255) NULL,
    CompareOperator NVARCHAR(255) NULL, Obligatorio BIT NOT NULL DEFAULT 0, DefaultValue NVARCHAR(255) NULL,
    HelpId INT NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_Button', N'U') IS NULL
CREATE TABLE dbo.ebk_Button (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, IdConfiguracion INT NULL,
    ProgramName NVARCHAR(255) NULL, ProgramSectionName NVARCHAR(255) NULL, Prompt NVARCHAR(255) NULL,
    Description NVARCHAR(500) NULL, [Order] INT NULL, IconPath NVARCHAR(500) NULL, ProcessType INT NULL,
    MinetraOptionType NVARCHAR(100) NULL, OptionTypeId NVARCHAR(100) NULL, MinetraParameters NVARCHAR(MAX) NULL,
    ExeFullPath NVARCHAR(500) NULL, ExeParameters NVARCHAR(MAX) NULL, Enabled BIT NOT NULL DEFAULT 1,
    IconImage VARBINARY(MAX) NULL, IconUser NVARCHAR(50) NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_Subset', N'U') IS NULL
CREATE TABLE dbo.ebk_Subset (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Code NVARCHAR(100) NULL, Title NVARCHAR(255) NULL,
    SourceType INT NULL, SourceId INT NULL, AllowNew BIT NOT NULL DEFAULT 0, AllowEdit BIT NOT NULL DEFAULT 0,
    AllowDelete BIT NOT NULL DEFAULT 0, [ReadOnly] BIT NOT NULL DEFAULT 0, MultiSelect BIT NOT NULL DEFAULT 0,
    DisplayEmailButton BIT NOT NULL DEFAULT 0, DisplayExcelButton BIT NOT NULL DEFAULT 0,
    DisplayPreviewButton BIT NOT NULL DEFAULT 0, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_FileAttach', N'U') IS NULL
CREATE TABLE dbo.ebk_FileAttach (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, ProgramSec NVARCHAR(100) NULL, IdSec INT NULL,
    FileName NVARCHAR(500) NULL, FileData VARBINARY(MAX) NULL, FileSize BIGINT NULL, ContentType NVARCHAR(100) NULL,
    AttachDate DATETIME NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_Dashboard', N'U') IS NULL
CREATE TABLE dbo.ebk_Dashboard (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Name NVARCHAR(255) NULL, Description NVARCHAR(500) NULL,
    XMLName NVARCHAR(255) NULL, XMLContent NVARCHAR(MAX) NULL, DashboardType INT NULL, UpdateByChk BIT NOT NULL DEFAULT 0,
    DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_DashboardQuestion', N'U') IS NULL
CREATE TABLE dbo.ebk_DashboardQuestion (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, DashboardId INT NOT NULL,
    FilterName NVARCHAR(255) NULL, FilterPrompt NVARCHAR(255) NULL, FieldType NVARCHAR(255) NULL,
    CompareOperator NVARCHAR(255) NULL, Obligatorio BIT NOT NULL DEFAULT 0, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_OLAPCube', N'U') IS NULL
CREATE TABLE dbo.ebk_OLAPCube (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Name NVARCHAR(255) NULL, Description NVARCHAR(500) NULL,
    ReportSourceId INT NULL, AllowExportExcel BIT NOT NULL DEFAULT 0, AllowPrintPreview BIT NOT NULL DEFAULT 0, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_TabEst', N'U') IS NULL
CREATE TABLE dbo.ebk_TabEst (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Code NVARCHAR(100) NULL, Description NVARCHAR(500) NULL,
    TableName NVARCHAR(128) NULL, Field1 NVARCHAR(128) NULL, Field2 NVARCHAR(128) NULL, Header1 NVARCHAR(255) NULL,
    Header2 NVARCHAR(255) NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_SubConjuntosIntegrador', N'U') IS NULL
CREATE TABLE dbo.ebk_SubConjuntosIntegrador (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, IntegradorId INT NULL,
    SubconjuntoId INT NULL, SubconjuntoName NVARCHAR(255) NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_EmailTemplate', N'U') IS NULL
CREATE TABLE dbo.ebk_EmailTemplate (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Name NVARCHAR(255) NULL, DisplayName NVARCHAR(255) NULL,
    EmailSender NVARCHAR(255) NULL, Subject NVARCHAR(500) NULL, Body NVARCHAR(MAX) NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_TemplateFilter', N'U') IS NULL
CREATE TABLE dbo.ebk_TemplateFilter (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, TemplateId INT NULL,
    FilterDescription NVARCHAR(500) NULL, FilterSelection NVARCHAR(MAX) NULL, ModifiedQuery NVARCHAR(MAX) NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_TemplateFilterDetail', N'U') IS NULL
CREATE TABLE dbo.ebk_TemplateFilterDetail (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, FilterId INT NOT NULL,
    FieldName NVARCHAR(128) NULL, FieldDescription NVARCHAR(255) NULL, FieldBookType NVARCHAR(100) NULL,
    SectionType NCHAR(1) NULL, Operator NVARCHAR(50) NULL, VariableName NVARCHAR(128) NULL, Ask BIT NOT NULL DEFAULT 0,
    Obligatorio BIT NOT NULL DEFAULT 0, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_Company', N'U') IS NULL
CREATE TABLE dbo.ebk_Company (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Rfc NVARCHAR(20) NULL, RazonSocial NVARCHAR(500) NULL,
    DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_AppExtAssembly', N'U') IS NULL
CREATE TABLE dbo.ebk_AppExtAssembly (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, AssemblyName NVARCHAR(255) NOT NULL,
    InstallDate DATETIME NOT NULL DEFAULT GETDATE(), DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_ProductoSatellite', N'U') IS NULL
CREATE TABLE dbo.ebk_ProductoSatellite (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Name NVARCHAR(255) NULL,
    FullName NVARCHAR(500) NULL, Description NVARCHAR(500) NULL, Version NVARCHAR(50) NULL, Status INT NULL,
    URL NVARCHAR(500) NULL, ExeFile NVARCHAR(500) NULL, Icon NVARCHAR(MAX) NULL, SerialNumber NVARCHAR(100) NULL,
    SerialKey NVARCHAR(255) NULL, NumberUsers INT NULL, ProductDate DATETIME NULL, CreationDate DATETIME NULL,
    InstallationDate DATETIME NULL, ExpirationDate DATETIME NULL, DaysToExpiration INT NULL, ClientId INT NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.NIVMEN00', N'U') IS NULL
CREATE TABLE dbo.NIVMEN00 (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, OptionTypeId INT NULL, ProgramCode NVARCHAR(100) NULL,
    Description NVARCHAR(255) NULL, DTUpdated DATETIME NULL);
IF OBJECT_ID(N'dbo.ebk_ProjectPermit', N'U') IS NULL
CREATE TABLE dbo.ebk_ProjectPermit (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Usuario NVARCHAR(50) NOT NULL,
    ProjectId INT NOT NULL, DTUpdated DATETIME NULL);
"

        ''' <summary>Crea en la base de libros las tablas del motor que falten.</summary>
        Public Shared Sub Verify(ByVal ConnectionString As String)
            CLS_BookSql.ExecuteNonQuery(Script, ConnectionString)
        End Sub

    End Class

End Namespace

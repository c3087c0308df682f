Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>
    ''' El catálogo de libros y plantillas (Book_Template, Book_Template_Fields) y la creación de las tablas físicas
    ''' de un libro a partir de su plantilla.
    ''' </summary>
    Friend NotInheritable Class CLS_BookCatalog

        Private Sub New()
        End Sub

#Region "Nombres de tabla"
        ''' <summary>Tabla de encabezado de un libro nuevo: la que pide el libro, o bok_ más su nombre sin signos.</summary>
        Friend Shared Function BuildHeaderTableName(ByVal Book As CLS_BookInfo) As String
            Dim name As String = If(String.IsNullOrWhiteSpace(Book.HeaderTableName), "bok_" & Book.Name, Book.HeaderTableName)
            Return Regex.Replace(name.Trim(), "[^A-Za-z0-9_]", "_")
        End Function

        ''' <summary>Tabla de detalle: la que pide el libro, o la del encabezado más _DET.</summary>
        Friend Shared Function BuildDetailTableName(ByVal Book As CLS_BookInfo) As String
            If Not String.IsNullOrWhiteSpace(Book.DetailTableName) Then Return Regex.Replace(Book.DetailTableName.Trim(), "[^A-Za-z0-9_]", "_")
            Return BuildHeaderTableName(Book) & "_DET"
        End Function

        ''' <summary>Tipo SQL de la columna de un campo de plantilla.</summary>
        Friend Shared Function ColumnType(ByVal Field As CLS_Template_Fields) As String
            Dim t As String = If(Field.FieldType, String.Empty).Trim().ToUpperInvariant()
            Dim len As String = If(Field.Length > 0 AndAlso Field.Length <= 4000, Field.Length.ToString(), "MAX")
            Select Case t
                Case "", "TEXT", "TYPE_TEXT", "LIST", "TYPE_LIST", "TYPE_ATTACHEDFILE", "TYPE_PASSWORD", "STRING"
                    Return "NVARCHAR(" & len & ")"
                Case "VARCHAR", "NVARCHAR", "CHAR", "NCHAR"
                    Return t & "(" & len & ")"
                Case "CHECKBOX", "TYPE_BOOLEAN", "BOOLEAN"
                    Return "BIT"
                Case "TYPE_NUMBER", "NUMBER", "NUMERIC"
                    Return "DECIMAL(38,10)"
                Case "TYPE_INT", "INTEGER"
                    Return "BIGINT"
                Case "TYPE_DATE", "DATE"
                    Return "DATETIME"
            End Select
            If Regex.IsMatch(t, "^[A-Z]+(\s*\(\s*(\d+|MAX)\s*(,\s*\d+\s*)?\))?$") Then Return t
            Return "NVARCHAR(MAX)"
        End Function
#End Region

#Region "Libros"
        Friend Shared Function GetBook(ByVal BookName As String, ByVal ConnectionString As String) As CLS_BookInfo
            Dim dt As DataTable = CLS_BookSql.ExecuteDatatable(
                "SELECT TOP (1) * FROM [Book_Template] WHERE BOOK_NAME = @book AND PARENT_TEMPLATE IS NULL",
                ConnectionString, New SqlParameter("@book", SqlDbType.NVarChar, 255) With {.Value = BookName})
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r As DataRow = dt.Rows(0)
            Return New CLS_BookInfo() With {
                .Id = CInt(r("IDTEMPLATE")), .TemplateId = CInt(r("IDTEMPLATE")), .Name = CStr(r("BOOK_NAME")),
                .Description = If(IsDBNull(r("DESCRIPTION")), Nothing, CStr(r("DESCRIPTION"))),
                .HeaderTableName = If(IsDBNull(r("HEADER_TABLE")), Nothing, CStr(r("HEADER_TABLE"))),
                .DetailTableName = If(IsDBNull(r("DETAIL_TABLE")), Nothing, CStr(r("DETAIL_TABLE"))),
                .Status = CType(CInt(r("STATUS")), CLS_BookInfo.eStatus), .InitialFolio = CInt(r("INITIAL_FOLIO")),
                .ActualFolio = CInt(r("ACTUAL_FOLIO")), .LastUser = If(IsDBNull(r("LAST_USER")), Nothing, CStr(r("LAST_USER"))),
                .IsForModule = CBool(r("IS_FOR_MODULE"))}
        End Function

        ''' <summary>Da de alta o pone al día un libro: su renglón del catálogo, sus campos y sus tablas físicas. Devuelve su Id.</summary>
        Friend Shared Function CreateOrUpdateBook(ByVal Book As CLS_BookInfo, ByVal Version As String, ByVal Template As CLS_Template,
                                                  ByVal AssemblyName As String, ByVal ConnectionString As String) As Integer
            CLS_BookSchema.Verify(ConnectionString)
            Dim existing As CLS_BookInfo = GetBook(Book.Name, ConnectionString)
            Dim header As String = If(existing IsNot Nothing, existing.HeaderTableName, BuildHeaderTableName(Book))
            Dim fields As CLS_Template_Field_Collection = If(Template IsNot Nothing AndAlso Template.Fields IsNot Nothing, Template.Fields, New CLS_Template_Field_Collection())
            Dim hasDetail As Boolean = fields.Exists(Function(f) Char.ToUpperInvariant(f.SectionType) = "D"c)
            Dim detail As String = If(existing IsNot Nothing AndAlso existing.DetailTableName IsNot Nothing, existing.DetailTableName,
                                      If(hasDetail, BuildDetailTableName(Book), Nothing))
            Dim prms As SqlParameter() = {
                New SqlParameter("@name", SqlDbType.NVarChar, 255) With {.Value = Book.Name},
                New SqlParameter("@desc", SqlDbType.NVarChar, 500) With {.Value = If(CObj(Book.Description), DBNull.Value)},
                New SqlParameter("@ver", SqlDbType.NVarChar, 50) With {.Value = If(CObj(Version), DBNull.Value)},
                New SqlParameter("@header", SqlDbType.NVarChar, 128) With {.Value = header},
                New SqlParameter("@detail", SqlDbType.NVarChar, 128) With {.Value = If(CObj(detail), DBNull.Value)},
                New SqlParameter("@status", SqlDbType.Int) With {.Value = CInt(Book.Status)},
                New SqlParameter("@ifolio", SqlDbType.Int) With {.Value = Book.InitialFolio},
                New SqlParameter("@afolio", SqlDbType.Int) With {.Value = Book.ActualFolio},
                New SqlParameter("@user", SqlDbType.NVarChar, 50) With {.Value = If(CObj(Book.LastUser), DBNull.Value)},
                New SqlParameter("@module", SqlDbType.Bit) With {.Value = Book.IsForModule},
                New SqlParameter("@asm", SqlDbType.NVarChar, 255) With {.Value = If(CObj(AssemblyName), DBNull.Value)}}
            Dim id As Integer
            If existing Is Nothing Then
                id = Convert.ToInt32(CLS_BookSql.ExecuteScalar(
                    "INSERT INTO [Book_Template] (BOOK_NAME, DESCRIPTION, VERSION, HEADER_TABLE, DETAIL_TABLE, STATUS, INITIAL_FOLIO, ACTUAL_FOLIO, LAST_USER, IS_FOR_MODULE, ASSEMBLY_NAME) " &
                    "OUTPUT INSERTED.IDTEMPLATE VALUES (@name, @desc, @ver, @header, @detail, @status, @ifolio, @afolio, @user, @module, @asm)",
                    ConnectionString, prms))
                CLS_BookSql.ExecuteNonQuery("UPDATE [Book_Template] SET BOOK_ID = IDTEMPLATE WHERE IDTEMPLATE = @id", ConnectionString, New SqlParameter("@id", id))
            Else
                id = existing.Id
                CLS_BookSql.ExecuteNonQuery(
                    "UPDATE [Book_Template] SET DESCRIPTION = @desc, VERSION = @ver, DETAIL_TABLE = @detail, LAST_USER = @user, ASSEMBLY_NAME = @asm, DTUpdated = GETDATE() WHERE BOOK_NAME = @name AND PARENT_TEMPLATE IS NULL",
                    ConnectionString, prms)
            End If
            SaveFields(id, fields, ConnectionString)
            CreateTable(header, FieldNames.ID, Nothing, fields.Where(Function(f) Char.ToUpperInvariant(f.SectionType) <> "D"c), ConnectionString)
            If detail IsNot Nothing Then
                CreateTable(detail, FieldNames.DetailID, FieldNames.ID, fields.Where(Function(f) Char.ToUpperInvariant(f.SectionType) = "D"c), ConnectionString)
            End If
            Return id
        End Function

        ''' <summary>CREATE TABLE si no existe, y ADD de las columnas que falten.</summary>
        Friend Shared Sub CreateTable(ByVal Table As String, ByVal KeyField As String, ByVal ParentKey As String,
                                      ByVal Fields As IEnumerable(Of CLS_Template_Fields), ByVal ConnectionString As String)
            Dim t As String = CLS_BookSql.QuoteName(Table)
            Dim sql As New Text.StringBuilder()
            sql.AppendLine("IF OBJECT_ID(@table, N'U') IS NULL CREATE TABLE " & t & " (" & CLS_BookSql.QuoteName(KeyField) & " INT IDENTITY(1,1) NOT NULL PRIMARY KEY" &
                           If(ParentKey Is Nothing, "", ", " & CLS_BookSql.QuoteName(ParentKey) & " INT NOT NULL") &
                           ", " & CLS_BookSql.QuoteName(FieldNames.DTCreated) & " DATETIME NOT NULL DEFAULT GETDATE(), " &
                           CLS_BookSql.QuoteName(FieldNames.DTUpdated) & " DATETIME NULL);")
            For Each f As CLS_Template_Fields In Fields
                sql.AppendLine("IF COL_LENGTH(@table, N'" & f.FieldName.Replace("'", "''") & "') IS NULL ALTER TABLE " & t &
                               " ADD " & CLS_BookSql.QuoteName(f.FieldName) & " " & ColumnType(f) & " NULL;")
            Next
            CLS_BookSql.ExecuteNonQuery(sql.ToString(), ConnectionString, New SqlParameter("@table", SqlDbType.NVarChar, 260) With {.Value = "dbo." & Table})
        End Sub
#End Region

#Region "Plantillas"
        Friend Shared Function GetTemplateRow(ByVal Where As String, ByVal Value As Object, ByVal ConnectionString As String) As DataRow
            Dim dt As DataTable = CLS_BookSql.ExecuteDatatable("SELECT TOP (1) * FROM [Book_Template] WHERE " & Where & " ORDER BY IDTEMPLATE",
                                                               ConnectionString, New SqlParameter("@v", Value))
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        Friend Shared Function GetFields(ByVal TemplateId As Integer, ByVal ConnectionString As String) As CLS_Template_Field_Collection
            Dim result As New CLS_Template_Field_Collection()
            Dim dt As DataTable = CLS_BookSql.ExecuteDatatable("SELECT * FROM [Book_Template_Fields] WHERE IDTEMPLATE = @id ORDER BY TabIndex, IDFIELD",
                                                               ConnectionString, New SqlParameter("@id", TemplateId))
            For Each r As DataRow In dt.Rows
                Dim s = Function(c As String) If(IsDBNull(r(c)), Nothing, CStr(r(c)))
                Dim n = Function(c As String) If(IsDBNull(r(c)), 0, CInt(r(c)))
                result.Add(New CLS_Template_Fields() With {
                    .Id = CInt(r("IDFIELD")), .FieldName = s("FieldName"), .Description = s("Description"), .FieldType = s("FieldType"),
                    .SectionType = CStr(r("SectionType")).FirstOrDefault(), .Length = n("Length"), .Width = n("Width"), .Coord_X = n("Coord_X"),
                    .Coord_Y = n("Coord_Y"), .TabIndex = n("TabIndex"), .Hide = CBool(r("Hide")), .Read_Only = CBool(r("Read_Only")),
                    .Letter = s("Letter"), .isMandatory = CBool(r("isMandatory")), .isPassword = CBool(r("isPassword")),
                    .Documentation = s("Documentation"), .DefaultValue = s("DefaultValue"), .DisplayFormat = s("DisplayFormat"),
                    .HelpId = n("HelpId"), .BaseField = n("BaseField")})
            Next
            Return result
        End Function

        ''' <summary>Reemplaza los campos de la plantilla TemplateId.</summary>
        Friend Shared Sub SaveFields(ByVal TemplateId As Integer, ByVal Fields As CLS_Template_Field_Collection, ByVal ConnectionString As String)
            CLS_BookSql.ExecuteNonQuery("DELETE FROM [Book_Template_Fields] WHERE IDTEMPLATE = @id", ConnectionString, New SqlParameter("@id", TemplateId))
            For Each f As CLS_Template_Fields In Fields
                InsertField(TemplateId, f, ConnectionString)
            Next
        End Sub

        Friend Shared Function InsertField(ByVal TemplateId As Integer, ByVal f As CLS_Template_Fields, ByVal ConnectionString As String) As Integer
            Dim v = Function(o As Object) If(o, DBNull.Value)
            Return Convert.ToInt32(CLS_BookSql.ExecuteScalar(
                "INSERT INTO [Book_Template_Fields] (IDTEMPLATE, FieldName, Description, FieldType, SectionType, Length, Width, Coord_X, Coord_Y, TabIndex, Hide, Read_Only, Letter, isMandatory, isPassword, Documentation, DefaultValue, DisplayFormat, HelpId, BaseField) " &
                "OUTPUT INSERTED.IDFIELD VALUES (@t, @name, @desc, @type, @sec, @len, @width, @x, @y, @tab, @hide, @ro, @letter, @mand, @pwd, @doc, @def, @fmt, @help, @base)",
                ConnectionString,
                New SqlParameter("@t", TemplateId), New SqlParameter("@name", f.FieldName), New SqlParameter("@desc", v(f.Description)),
                New SqlParameter("@type", v(f.FieldType)), New SqlParameter("@sec", CStr(f.SectionType)), New SqlParameter("@len", f.Length),
                New SqlParameter("@width", f.Width), New SqlParameter("@x", f.Coord_X), New SqlParameter("@y", f.Coord_Y),
                New SqlParameter("@tab", f.TabIndex), New SqlParameter("@hide", f.Hide), New SqlParameter("@ro", f.Read_Only),
                New SqlParameter("@letter", v(f.Letter)), New SqlParameter("@mand", f.isMandatory), New SqlParameter("@pwd", f.isPassword),
                New SqlParameter("@doc", v(f.Documentation)), New SqlParameter("@def", v(f.DefaultValue)), New SqlParameter("@fmt", v(f.DisplayFormat)),
                New SqlParameter("@help", f.HelpId), New SqlParameter("@base", f.BaseField)))
        End Function
#End Region

    End Class

End Namespace

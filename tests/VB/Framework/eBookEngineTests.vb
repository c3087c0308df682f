Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Framework

    Public Class eBookEngineTests

        <Fact>
        Public Sub BookTablesAreBuiltFromTheBookName()
            Dim book As New CLS_BookInfo() With {.Name = "@GACat Series.01"}
            Assert.Equal("bok__GACat_Series_01", CLS_BookCatalog.BuildHeaderTableName(book))
            Assert.Equal("bok__GACat_Series_01_DET", CLS_BookCatalog.BuildDetailTableName(book))
            book.HeaderTableName = "CFDv40"
            Assert.Equal("CFDv40_DET", CLS_BookCatalog.BuildDetailTableName(book))
        End Sub

        <Fact>
        Public Sub InsertTakesEveryValueAsATypedParameterAndLeavesTheKeyToTheDatabase()
            Dim values As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("Nombre", "O'Brien; DROP TABLE x", ModEnums.FieldType.TEXT),
                New CLS_FieldValues("Total", "1234.5", ModEnums.FieldType.numerico),
                New CLS_FieldValues("Activo", "1", ModEnums.FieldType.TrueFalse),
                New CLS_FieldValues("NUM_DOC", "5", ModEnums.FieldType.PrimaryKey)}
            Using cmd As SqlCommand = CLS_BookSql.BuildInsert("bok_Series", values, FieldNames.ID, True)
                Assert.Equal("INSERT INTO [bok_Series] ([Nombre], [Total], [Activo]) OUTPUT INSERTED.[NUM_DOC] VALUES (@p0, @p1, @p2)", cmd.CommandText)
                Assert.Equal("O'Brien; DROP TABLE x", cmd.Parameters("@p0").Value)
                Assert.Equal(SqlDbType.Decimal, cmd.Parameters("@p1").SqlDbType)
                Assert.Equal(True, cmd.Parameters("@p2").Value)
            End Using
        End Sub

        <Fact>
        Public Sub DetailInsertCarriesTheHeaderKey()
            Using cmd As SqlCommand = CLS_BookSql.BuildInsert("bok_Series_DET", New List(Of CLS_FieldValues) From {New CLS_FieldValues("Serie", "A", ModEnums.FieldType.String)}, FieldNames.ID, False)
                Assert.Equal("INSERT INTO [bok_Series_DET] ([NUM_DOC], [Serie]) VALUES (@key, @p0)", cmd.CommandText)
            End Using
        End Sub

        <Fact>
        Public Sub UpdateSetsTheValuesButNotTheKey()
            Dim values As New List(Of CLS_FieldValues) From {
                New CLS_FieldValues("NUM_DOC", "9", ModEnums.FieldType.PrimaryKey),
                New CLS_FieldValues("Fecha", New DateTime(2024, 5, 1), ModEnums.FieldType.fecha)}
            Using cmd As SqlCommand = CLS_BookSql.BuildUpdate("bok_Series", values, FieldNames.ID, 7)
                Assert.Equal("UPDATE [bok_Series] SET [Fecha] = @p0, [DTUpdated] = GETDATE() WHERE [NUM_DOC] = @key", cmd.CommandText)
                Assert.Equal(7L, cmd.Parameters("@key").Value)
                Assert.Equal(New DateTime(2024, 5, 1), cmd.Parameters("@p0").Value)
            End Using
        End Sub

        <Fact>
        Public Sub ADateValueOfDateTimeMinValueGoesAsNullAndAnyOtherAsItIs()
            Assert.Equal(DBNull.Value, CLS_BookSql.ToParameter("@p", New CLS_FieldValues("c", DateTime.MinValue, ModEnums.FieldType.DateTime)).Value)
            Assert.Equal(New DateTime(1753, 1, 1), CLS_BookSql.ToParameter("@p", New CLS_FieldValues("c", New DateTime(1753, 1, 1), ModEnums.FieldType.DateTime)).Value)
        End Sub

        <Fact>
        Public Sub ColumnNamesCannotBreakOutOfTheirBrackets()
            Assert.Equal("[a]]; DROP TABLE x;--]", CLS_BookSql.QuoteName("a]; DROP TABLE x;--"))
        End Sub

        <Fact>
        Public Sub FieldTypeSpellingsOfOneKindShareItsParameterType()
            Dim kinds = {ModEnums.FieldType.Text, ModEnums.FieldType.STRING, ModEnums.FieldType.Cadena, ModEnums.FieldType.Entero,
                         ModEnums.FieldType.Numeric, ModEnums.FieldType.DATE, ModEnums.FieldType.Lógico}
            Dim expected = {SqlDbType.NVarChar, SqlDbType.NVarChar, SqlDbType.NVarChar, SqlDbType.BigInt,
                            SqlDbType.Decimal, SqlDbType.DateTime, SqlDbType.Bit}
            For i As Integer = 0 To kinds.Length - 1
                Assert.Equal(expected(i), CLS_BookSql.ToParameter("@p", New CLS_FieldValues("c", Nothing, kinds(i))).SqlDbType)
            Next
        End Sub

        <Fact>
        Public Sub TemplateFieldTypesBecomeSafeColumnTypes()
            Assert.Equal("NVARCHAR(255)", CLS_BookCatalog.ColumnType(New CLS_Template_Fields() With {.FieldType = "NVARCHAR(255)"}))
            Assert.Equal("NVARCHAR(4000)", CLS_BookCatalog.ColumnType(New CLS_Template_Fields() With {.FieldType = "TYPE_ATTACHEDFILE", .Length = 4000}))
            Assert.Equal("NVARCHAR(MAX)", CLS_BookCatalog.ColumnType(New CLS_Template_Fields() With {.FieldType = "INT); DROP TABLE x"}))
        End Sub

        <Fact>
        Public Sub SchemaScriptsRunBatchByBatchSplitAtGo()
            Dim batches = SQLDisconectedSchema.Batches("CREATE TABLE a (x INT)" & vbCrLf & "go" & vbCrLf & "CREATE PROCEDURE p AS SELECT 'GO'" & vbCrLf & "  GO  " & vbCrLf)
            Assert.Equal(2, batches.Count)
            Assert.Contains("SELECT 'GO'", batches(1))
        End Sub

    End Class

End Namespace

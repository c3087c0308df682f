Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    ''' <summary>Lectura y alta de campos de plantilla (Book_Template_Fields) para CLS_DOC_GRL01 y CLS_Doc_Num03.</summary>
    Friend Module CLS_DocFields

        Friend Function Find(ByVal TemplateId As Integer, ByVal FieldName As String) As DataTable
            Return CLS_BookSql.ExecuteDatatable(
                "SELECT * FROM [Book_Template_Fields] WHERE IDTEMPLATE = @t AND (@name IS NULL OR FieldName = @name) ORDER BY IDFIELD",
                CLS_BookConnection.Current, New SqlParameter("@t", TemplateId),
                New SqlParameter("@name", SqlDbType.NVarChar, 128) With {.Value = If(String.IsNullOrEmpty(FieldName), DBNull.Value, CObj(FieldName))})
        End Function

        Friend Function Insert(ByVal TemplateId As Integer, ByVal FieldName As String, ByVal Description As String, ByVal FieldType As String,
                               ByVal SectionType As Char, ByVal Length As Integer, ByVal Width As Integer, ByVal X As Integer, ByVal Y As Integer,
                               ByVal TabIndex As Integer, ByVal Hide As Boolean, ByVal Mandatory As Boolean, ByVal Documentation As String) As Integer
            Return CLS_BookCatalog.InsertField(TemplateId, New BusinessLayer.CLS_Template_Fields() With {
                .FieldName = FieldName, .Description = Description, .FieldType = FieldType, .SectionType = SectionType, .Length = Length,
                .Width = Width, .Coord_X = X, .Coord_Y = Y, .TabIndex = TabIndex, .Hide = Hide, .isMandatory = Mandatory,
                .Documentation = Documentation}, CLS_BookConnection.Current)
        End Function

        Friend Sub Delete(ByVal FieldId As Integer)
            CLS_BookSql.ExecuteNonQuery("DELETE FROM [Book_Template_Fields] WHERE IDFIELD = @id", CLS_BookConnection.Current, New SqlParameter("@id", FieldId))
        End Sub

        Friend Function Text(ByVal r As DataRow, ByVal Column As String) As String
            Return If(IsDBNull(r(Column)), String.Empty, CStr(r(Column)))
        End Function

        Friend Function Number(ByVal r As DataRow, ByVal Column As String) As Short
            Return If(IsDBNull(r(Column)), 0S, CShort(r(Column)))
        End Function

    End Module

End Namespace

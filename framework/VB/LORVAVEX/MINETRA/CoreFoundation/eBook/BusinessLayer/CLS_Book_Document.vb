Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>Un documento de un libro: SetNumDocto carga en dtDet sus renglones de detalle.</summary>
    Public Class CLS_Book_Document

        Private ReadOnly _Book As CLS_BookInfo
        Public Property ConnectionString As String
        Public Property dtDet As New DataTable()

        Public Sub New(ByVal Book As CLS_BookInfo)
            _Book = Book
        End Sub

        Public Sub SetNumDocto(ByVal NumDocto As Integer)
            Dim conn As String = New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString
            dtDet = CLS_BookSql.ExecuteDatatable("SELECT * FROM " & CLS_BookSql.QuoteName(_Book.DetailTableName) & " WHERE " &
                                                 CLS_BookSql.QuoteName(FieldNames.ID) & " = @id ORDER BY " & CLS_BookSql.QuoteName(FieldNames.DetailID),
                                                 conn, New SqlParameter("@id", NumDocto))
        End Sub

    End Class

End Namespace

Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>
    ''' Los registros de un libro en tablas en memoria: el encabezado (y el detalle) que cumplen un filtro.
    ''' Update escribe en la base los renglones agregados, cambiados o borrados.
    ''' </summary>
    Public Class CLS_BookDataset

#Region "Propiedades"
        Public Property BookName As String
        Public Property ConnectionString As String
        Public Property HeaderTable As DataTable
        Public Property DetailTable As DataTable
#End Region

        Private ReadOnly _HeaderSql As String
        Private ReadOnly _DetailSql As String

        Public Sub New(ByVal BookName As String, ByVal HeaderFilter As String)
            Me.New(BookName, HeaderFilter, Nothing, Nothing)
        End Sub

        ''' <summary>BookName es un libro del catálogo o, si no está, una tabla o vista; los filtros son condiciones WHERE.</summary>
        Public Sub New(ByVal BookName As String, ByVal HeaderFilter As String, ByVal DetailFilter As String, ByVal ConnectionString As String)
            Me.BookName = BookName
            Dim maestra As New CLS_MAESTRA() With {.ConnectionString = ConnectionString}
            Me.ConnectionString = maestra.ConnectionString
            Dim header As String = BookName
            Dim detail As String = Nothing
            Dim info = CLS_BookCatalog.GetBook(BookName, Me.ConnectionString)
            If info IsNot Nothing Then
                header = info.HeaderTableName
                detail = info.DetailTableName
            End If
            _HeaderSql = "SELECT * FROM " & CLS_BookSql.QuoteName(header) & If(String.IsNullOrWhiteSpace(HeaderFilter), "", " WHERE " & HeaderFilter)
            HeaderTable = Fill(_HeaderSql)
            HeaderTable.TableName = header
            If detail IsNot Nothing Then
                _DetailSql = "SELECT * FROM " & CLS_BookSql.QuoteName(detail) & If(String.IsNullOrWhiteSpace(DetailFilter), " WHERE 1 = 0", " WHERE " & DetailFilter)
                DetailTable = Fill(_DetailSql)
                DetailTable.TableName = detail
            End If
        End Sub

        Private Function Fill(ByVal Sql As String) As DataTable
            Dim dt As New DataTable()
            Using da As New SqlDataAdapter(Sql, ConnectionString)
                da.MissingSchemaAction = MissingSchemaAction.AddWithKey
                da.Fill(dt)
            End Using
            Return dt
        End Function

        ''' <summary>Escribe los cambios del encabezado y del detalle. Devuelve los renglones escritos.</summary>
        Public Function Update() As Integer
            Dim n As Integer = Save(_HeaderSql, HeaderTable)
            If DetailTable IsNot Nothing Then n += Save(_DetailSql, DetailTable)
            Return n
        End Function

        Private Function Save(ByVal Sql As String, ByVal Table As DataTable) As Integer
            Using da As New SqlDataAdapter(Sql, ConnectionString), cb As New SqlCommandBuilder(da)
                Return da.Update(Table)
            End Using
        End Function

    End Class

End Namespace

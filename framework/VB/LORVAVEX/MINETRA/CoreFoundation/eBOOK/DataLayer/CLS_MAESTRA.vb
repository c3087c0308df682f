Imports System.Data.SqlClient

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>
    ''' El catálogo de libros: traduce el nombre lógico de un libro a sus tablas físicas
    ''' (encabezado y detalle) según Book_Template.
    ''' </summary>
    Public Class CLS_MAESTRA

#Region "Campos"
        ''' <summary>Columnas de todo libro, y la del folio fiscal de los libros de comprobantes.</summary>
        Public Class FieldNames
            Inherits DataLayer.FieldNames
            Public Const UUID As String = "UUID"
        End Class
#End Region

#Region "Propiedades"
        Private _ConnectionString As String

        ''' <summary>Base de datos de libros; si no se indica, la del proyecto activo.</summary>
        Public Property ConnectionString As String
            Get
                If String.IsNullOrEmpty(_ConnectionString) Then Return CLS_BookConnection.Current
                Return _ConnectionString
            End Get
            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property
#End Region

#Region "Métodos"
        ''' <summary>Tabla física del encabezado del libro; vacío si el libro no existe.</summary>
        Public Overridable Function GetHeaderTableName(ByVal BookName As String) As String
            Return GetTableName(BookName, "HEADER_TABLE")
        End Function

        ''' <summary>Tabla física del detalle del libro; vacío si el libro no existe o no tiene detalle.</summary>
        Public Overridable Function GetDetailTableName(ByVal BookName As String) As String
            Return GetTableName(BookName, "DETAIL_TABLE")
        End Function

        ''' <summary>Tabla física del detalle del libro con ese Id (IDTEMPLATE); vacío si no existe o no tiene detalle.</summary>
        Public Overridable Function GetDetailTableName(ByVal BookId As Integer) As String
            Dim r As Object = CLS_BookSql.ExecuteScalar(
                "SELECT TOP (1) DETAIL_TABLE FROM [Book_Template] WHERE IDTEMPLATE = @id",
                ConnectionString, New SqlParameter("@id", SqlDbType.Int) With {.Value = BookId})
            If r Is Nothing OrElse TypeOf r Is DBNull Then Return String.Empty
            Return CStr(r)
        End Function

        ''' <summary>Id del libro (IDTEMPLATE) cuya tabla de encabezado o detalle es TableName; 0 si no hay.</summary>
        Public Overridable Function GetBookIdbyTableName(ByVal TableName As String) As Integer
            Dim r As Object = CLS_BookSql.ExecuteScalar(
                "SELECT TOP (1) IDTEMPLATE FROM [Book_Template] WHERE HEADER_TABLE = @table OR DETAIL_TABLE = @table",
                ConnectionString, New SqlParameter("@table", SqlDbType.NVarChar, 128) With {.Value = TableName.Trim("["c, "]"c)})
            If r Is Nothing OrElse TypeOf r Is DBNull Then Return 0
            Return Convert.ToInt32(r)
        End Function

        Private Function GetTableName(ByVal BookName As String, ByVal Column As String) As String
            Dim r As Object = CLS_BookSql.ExecuteScalar(
                "SELECT TOP (1) " & Column & " FROM [Book_Template] WHERE BOOK_NAME = @book",
                ConnectionString, New SqlParameter("@book", SqlDbType.NVarChar, 255) With {.Value = BookName})
            If r Is Nothing OrElse TypeOf r Is DBNull Then Return String.Empty
            Return CStr(r)
        End Function
#End Region

    End Class

End Namespace

Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>
    ''' Altas y cambios en un libro: convierte listas de CLS_FieldValues en INSERT / UPDATE con parámetros
    ''' sobre las tablas físicas del libro (encabezado y, si se dan, renglones de detalle).
    ''' </summary>
    Public NotInheritable Class Functions

        Private Sub New()
        End Sub

        ''' <summary>Tabla física del encabezado de un libro de la base de libros activa.</summary>
        Public Shared Function GetHeaderTableName(ByVal BookName As String) As String
            Return New CLS_MAESTRA().GetHeaderTableName(BookName)
        End Function

        ''' <summary>Da de alta un registro (y sus renglones de detalle). Devuelve el NUM_DOC nuevo.</summary>
        Public Shared Function InsertinBook(ByVal BookName As String, ByVal HeaderValues As List(Of CLS_FieldValues),
                                           ByVal DetailValues As List(Of List(Of CLS_FieldValues)),
                                           Optional ByVal _ConnectionString As String = Nothing) As Integer
            Dim maestra As New CLS_MAESTRA() With {.ConnectionString = _ConnectionString}
            Dim header As String = maestra.GetHeaderTableName(BookName)
            Dim detail As String = If(DetailValues Is Nothing, Nothing, maestra.GetDetailTableName(BookName))
            RequireTables(BookName, header, detail)
            Using cn As New SqlConnection(maestra.ConnectionString)
                cn.Open()
                Using tr As SqlTransaction = cn.BeginTransaction()
                    Dim id As Long
                    Using cmd As SqlCommand = CLS_BookSql.BuildInsert(header, HeaderValues, FieldNames.ID, True)
                        cmd.Connection = cn : cmd.Transaction = tr
                        id = Convert.ToInt64(cmd.ExecuteScalar())
                    End Using
                    InsertDetail(cn, tr, detail, DetailValues, id)
                    tr.Commit()
                    Return CInt(id)
                End Using
            End Using
        End Function

        ''' <summary>Cambia el registro Id (y, si se dan, reemplaza sus renglones de detalle). Devuelve los registros cambiados.</summary>
        Public Shared Function UpdateinBook(ByVal BookName As String, ByVal HeaderValues As List(Of CLS_FieldValues),
                                           ByVal DetailValues As List(Of List(Of CLS_FieldValues)), ByVal Id As Long,
                                           Optional ByVal _ConnectionString As String = Nothing) As Integer
            Dim maestra As New CLS_MAESTRA() With {.ConnectionString = _ConnectionString}
            Dim header As String = maestra.GetHeaderTableName(BookName)
            Dim detail As String = If(DetailValues Is Nothing, Nothing, maestra.GetDetailTableName(BookName))
            RequireTables(BookName, header, detail)
            Using cn As New SqlConnection(maestra.ConnectionString)
                cn.Open()
                Using tr As SqlTransaction = cn.BeginTransaction()
                    Dim rows As Integer
                    Using cmd As SqlCommand = CLS_BookSql.BuildUpdate(header, HeaderValues, FieldNames.ID, Id)
                        cmd.Connection = cn : cmd.Transaction = tr
                        rows = cmd.ExecuteNonQuery()
                    End Using
                    If detail IsNot Nothing Then
                        Using cmd As New SqlCommand("DELETE FROM " & CLS_BookSql.QuoteName(detail) & " WHERE " & CLS_BookSql.QuoteName(FieldNames.ID) & " = @key", cn, tr)
                            cmd.Parameters.Add(New SqlParameter("@key", SqlDbType.BigInt) With {.Value = Id})
                            cmd.ExecuteNonQuery()
                        End Using
                        InsertDetail(cn, tr, detail, DetailValues, Id)
                    End If
                    tr.Commit()
                    Return rows
                End Using
            End Using
        End Function

        Private Shared Sub RequireTables(ByVal BookName As String, ByVal Header As String, ByVal Detail As String)
            If String.IsNullOrEmpty(Header) Then Throw New Exception(String.Format("El libro '{0}' no existe en el catálogo de libros.", BookName))
            If Detail IsNot Nothing AndAlso Detail.Length = 0 Then Throw New Exception(String.Format("El libro '{0}' no tiene detalle.", BookName))
        End Sub

        Private Shared Sub InsertDetail(ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal DetailTable As String,
                                        ByVal DetailValues As List(Of List(Of CLS_FieldValues)), ByVal Id As Long)
            If DetailValues Is Nothing Then Return
            For Each row As List(Of CLS_FieldValues) In DetailValues
                Using cmd As SqlCommand = CLS_BookSql.BuildInsert(DetailTable, row, FieldNames.ID, False)
                    cmd.Connection = cn : cmd.Transaction = tr
                    cmd.Parameters("@key").Value = Id
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

    End Class

End Namespace

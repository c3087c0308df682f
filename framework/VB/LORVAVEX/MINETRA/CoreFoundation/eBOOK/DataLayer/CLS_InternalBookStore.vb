Imports System.Data.SqlClient
Imports System.Reflection

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>
    ''' Guarda y lee las entidades de un libro interno (tabla ebk_*) columna por propiedad:
    ''' cada propiedad sencilla (texto, número, fecha, booleano, enumeración, bytes) es una columna del mismo nombre.
    ''' </summary>
    Friend Class CLS_InternalBookStore(Of T As New)

        Private ReadOnly _Table As String
        Friend Property ConnectionString As String

        Friend Sub New(ByVal TableName As String, Optional ByVal ConnectionString As String = Nothing)
            _Table = TableName
            Me.ConnectionString = ConnectionString
        End Sub

        Private ReadOnly Property Connection As String
            Get
                Return If(String.IsNullOrEmpty(ConnectionString), CLS_BookConnection.Current, ConnectionString)
            End Get
        End Property

        Private Shared Function Columns() As List(Of PropertyInfo)
            Return GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
                Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso p.Name <> "ConnectionString" AndAlso IsSimple(p.PropertyType)).ToList()
        End Function

        Private Shared Function IsSimple(ByVal t As Type) As Boolean
            t = If(Nullable.GetUnderlyingType(t), t)
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse
                   t Is GetType(DateTime) OrElse t Is GetType(Byte())
        End Function

        Private Shared Function ToDb(ByVal v As Object) As Object
            If v Is Nothing Then Return DBNull.Value
            If v.GetType().IsEnum Then Return Convert.ToInt32(v)
            If TypeOf v Is Char Then Return CStr(v)
            If TypeOf v Is DateTime AndAlso CDate(v) = DateTime.MinValue Then Return DBNull.Value
            Return v
        End Function

        ''' <summary>Alta (Id = 0) o cambio del registro; devuelve su Id.</summary>
        Friend Function Save(ByVal Item As T) As Integer
            Dim idProp As PropertyInfo = GetType(T).GetProperty("Id")
            Dim id As Integer = CInt(idProp.GetValue(Item))
            Dim cols = Columns().Where(Function(p) p.Name <> "Id").ToList()
            Dim prms As New List(Of SqlParameter)
            For i As Integer = 0 To cols.Count - 1
                prms.Add(New SqlParameter("@p" & i, ToDb(cols(i).GetValue(Item))))
            Next
            Dim sql As String
            If id > 0 Then
                sql = "UPDATE " & CLS_BookSql.QuoteName(_Table) & " SET " &
                      String.Join(", ", cols.Select(Function(c, i) CLS_BookSql.QuoteName(c.Name) & " = @p" & i)) &
                      ", DTUpdated = GETDATE() WHERE Id = @id; SELECT @id"
                prms.Add(New SqlParameter("@id", id))
            Else
                sql = "INSERT INTO " & CLS_BookSql.QuoteName(_Table) & " (" & String.Join(", ", cols.Select(Function(c) CLS_BookSql.QuoteName(c.Name))) &
                      ") OUTPUT INSERTED.Id VALUES (" & String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")"
            End If
            id = Convert.ToInt32(CLS_BookSql.ExecuteScalar(sql, Connection, prms.ToArray()))
            idProp.SetValue(Item, id)
            Return id
        End Function

        ''' <summary>Los registros cuyas columnas valen lo indicado (todos si no se indica nada).</summary>
        Friend Function FindBy(ByVal ParamArray Filter() As KeyValuePair(Of String, Object)) As List(Of T)
            Dim prms As New List(Of SqlParameter)
            Dim where As New List(Of String)
            For i As Integer = 0 To Filter.Length - 1
                where.Add(CLS_BookSql.QuoteName(Filter(i).Key) & " = @f" & i)
                prms.Add(New SqlParameter("@f" & i, ToDb(Filter(i).Value)))
            Next
            Dim sql As String = "SELECT * FROM " & CLS_BookSql.QuoteName(_Table) &
                                If(where.Count > 0, " WHERE " & String.Join(" AND ", where), "") & " ORDER BY Id"
            Dim result As New List(Of T)
            Dim cols = Columns()
            For Each row As DataRow In CLS_BookSql.ExecuteDatatable(sql, Connection, prms.ToArray()).Rows
                Dim item As New T()
                For Each c As PropertyInfo In cols
                    If row.Table.Columns.Contains(c.Name) AndAlso Not IsDBNull(row(c.Name)) Then
                        Dim t As Type = If(Nullable.GetUnderlyingType(c.PropertyType), c.PropertyType)
                        Dim v As Object = row(c.Name)
                        If t.IsEnum Then
                            v = [Enum].ToObject(t, Convert.ToInt32(v))
                        ElseIf t Is GetType(Char) Then
                            v = CStr(v).FirstOrDefault()
                        ElseIf t IsNot GetType(Byte()) Then
                            v = Convert.ChangeType(v, t, Globalization.CultureInfo.InvariantCulture)
                        End If
                        c.SetValue(item, v)
                    End If
                Next
                result.Add(item)
            Next
            Return result
        End Function

        ''' <summary>Los registros que coinciden con los textos no vacíos y los números distintos de cero del ejemplo.</summary>
        Friend Function FindByExample(ByVal Example As T) As List(Of T)
            Dim filter As New List(Of KeyValuePair(Of String, Object))
            For Each c As PropertyInfo In Columns()
                Dim v As Object = c.GetValue(Example)
                If v Is Nothing OrElse TypeOf v Is Boolean OrElse TypeOf v Is DateTime OrElse TypeOf v Is Byte() OrElse v.GetType().IsEnum Then Continue For
                If TypeOf v Is String AndAlso CStr(v).Length = 0 Then Continue For
                If Not TypeOf v Is String AndAlso Not TypeOf v Is Char AndAlso Convert.ToDecimal(v) = 0D Then Continue For
                filter.Add(New KeyValuePair(Of String, Object)(c.Name, v))
            Next
            Return FindBy(filter.ToArray())
        End Function

        ''' <summary>El primer registro que cumple el filtro, o Nothing.</summary>
        Friend Function FindFirst(ByVal Column As String, ByVal Value As Object) As T
            Return FindBy(New KeyValuePair(Of String, Object)(Column, Value)).FirstOrDefault()
        End Function

        ''' <summary>Borra los registros cuya columna vale lo indicado.</summary>
        Friend Function Delete(ByVal Column As String, ByVal Value As Object) As Integer
            Return CLS_BookSql.ExecuteNonQuery("DELETE FROM " & CLS_BookSql.QuoteName(_Table) & " WHERE " & CLS_BookSql.QuoteName(Column) & " = @v",
                                               Connection, New SqlParameter("@v", ToDb(Value)))
        End Function

    End Class

End Namespace

Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>
    ''' Órdenes con parámetros del motor de libros: arma los INSERT / UPDATE de un libro a partir de
    ''' sus CLS_FieldValues y los ejecuta sobre SQL Server.
    ''' </summary>
    Public NotInheritable Class CLS_BookSql

        Private Sub New()
        End Sub

        ''' <summary>Nombre de columna entre corchetes (el nombre no puede ir como parámetro).</summary>
        Public Shared Function QuoteName(ByVal Name As String) As String
            If String.IsNullOrWhiteSpace(Name) Then Throw New ArgumentException("Nombre de campo vacío.")
            Return "[" & Name.Trim().Trim("["c, "]"c).Replace("]", "]]") & "]"
        End Function

        ''' <summary>El valor convertido al tipo SQL que indica su FieldType; una fecha DateTime.MinValue (sin fecha) va como NULL.</summary>
        Public Shared Function ToParameter(ByVal Name As String, ByVal Field As CLS_FieldValues) As SqlParameter
            Dim p As New SqlParameter(Name, DBNull.Value)
            Dim v As Object = Field.Value
            Dim s As String = If(v Is Nothing OrElse TypeOf v Is DBNull, Nothing, Convert.ToString(v, Globalization.CultureInfo.CurrentCulture))
            Select Case Field.FieldType
                Case ModEnums.FieldType.Integer
                    p.SqlDbType = SqlDbType.BigInt
                    If Not String.IsNullOrWhiteSpace(s) Then p.Value = Convert.ToInt64(Decimal.Parse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture))
                Case ModEnums.FieldType.Decimal
                    p.SqlDbType = SqlDbType.Decimal
                    p.Precision = 38 : p.Scale = 10
                    If Not String.IsNullOrWhiteSpace(s) Then p.Value = If(TypeOf v Is String, Decimal.Parse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture), Convert.ToDecimal(v))
                Case ModEnums.FieldType.Date, ModEnums.FieldType.DateTime
                    p.SqlDbType = SqlDbType.DateTime
                    If Not String.IsNullOrWhiteSpace(s) Then p.Value = If(TypeOf v Is DateTime, v, DateTime.Parse(s, Globalization.CultureInfo.CurrentCulture))
                    If DateTime.MinValue.Equals(p.Value) Then p.Value = DBNull.Value
                Case ModEnums.FieldType.TrueFalse
                    p.SqlDbType = SqlDbType.Bit
                    If Not String.IsNullOrWhiteSpace(s) Then
                        Dim b As Boolean
                        p.Value = If(Boolean.TryParse(s, b), b, Convert.ToDecimal(s, Globalization.CultureInfo.InvariantCulture) <> 0D)
                    End If
                Case Else
                    p.SqlDbType = SqlDbType.NVarChar
                    p.Size = -1
                    If s IsNot Nothing Then p.Value = s
            End Select
            Return p
        End Function

        ''' <summary>INSERT INTO [tabla] ([c1],...) VALUES (@p0,...) con sus parámetros; la llave la pone la base (o @key en el detalle).</summary>
        Public Shared Function BuildInsert(ByVal TableName As String, ByVal Fields As List(Of CLS_FieldValues), ByVal KeyField As String, ByVal OutputKey As Boolean) As SqlCommand
            Dim cmd As New SqlCommand()
            Dim cols As New List(Of String)
            Dim vals As New List(Of String)
            If KeyField IsNot Nothing AndAlso Not OutputKey Then
                cols.Add(QuoteName(KeyField)) : vals.Add("@key")
                cmd.Parameters.Add(New SqlParameter("@key", SqlDbType.BigInt))
            End If
            Dim i As Integer = 0
            For Each f As CLS_FieldValues In If(Fields, New List(Of CLS_FieldValues))
                If String.Equals(f.FieldName, KeyField, StringComparison.OrdinalIgnoreCase) Then Continue For
                cols.Add(QuoteName(f.FieldName))
                vals.Add("@p" & i)
                cmd.Parameters.Add(ToParameter("@p" & i, f))
                i += 1
            Next
            Dim sql As New Text.StringBuilder("INSERT INTO " & QuoteName(TableName))
            If cols.Count = 0 Then
                sql.Append(If(OutputKey, " OUTPUT INSERTED." & QuoteName(KeyField), "") & " DEFAULT VALUES")
            Else
                sql.Append(" (" & String.Join(", ", cols) & ")")
                If OutputKey Then sql.Append(" OUTPUT INSERTED." & QuoteName(KeyField))
                sql.Append(" VALUES (" & String.Join(", ", vals) & ")")
            End If
            cmd.CommandText = sql.ToString()
            Return cmd
        End Function

        ''' <summary>UPDATE [tabla] SET [c1]=@p0,... WHERE [llave]=@key con sus parámetros.</summary>
        Public Shared Function BuildUpdate(ByVal TableName As String, ByVal Fields As List(Of CLS_FieldValues), ByVal KeyField As String, ByVal Id As Long) As SqlCommand
            Dim cmd As New SqlCommand()
            Dim sets As New List(Of String)
            Dim i As Integer = 0
            For Each f As CLS_FieldValues In If(Fields, New List(Of CLS_FieldValues))
                If String.Equals(f.FieldName, KeyField, StringComparison.OrdinalIgnoreCase) Then Continue For
                sets.Add(QuoteName(f.FieldName) & " = @p" & i)
                cmd.Parameters.Add(ToParameter("@p" & i, f))
                i += 1
            Next
            sets.Add(QuoteName(FieldNames.DTUpdated) & " = GETDATE()")
            cmd.CommandText = "UPDATE " & QuoteName(TableName) & " SET " & String.Join(", ", sets) & " WHERE " & QuoteName(KeyField) & " = @key"
            cmd.Parameters.Add(New SqlParameter("@key", SqlDbType.BigInt) With {.Value = Id})
            Return cmd
        End Function

        ''' <summary>Ejecuta una consulta con parámetros y devuelve su tabla.</summary>
        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal ConnectionString As String, ByVal ParamArray Parameters() As SqlParameter) As DataTable
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(Sql, cn), da As New SqlDataAdapter(cmd)
                cmd.Parameters.AddRange(Parameters)
                Dim dt As New DataTable()
                da.Fill(dt)
                Return dt
            End Using
        End Function

        ''' <summary>Ejecuta una consulta con parámetros y devuelve el primer valor.</summary>
        Public Shared Function ExecuteScalar(ByVal Sql As String, ByVal ConnectionString As String, ByVal ParamArray Parameters() As SqlParameter) As Object
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(Sql, cn)
                cmd.Parameters.AddRange(Parameters)
                cn.Open()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        ''' <summary>Ejecuta una orden con parámetros y devuelve los registros afectados.</summary>
        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal ConnectionString As String, ByVal ParamArray Parameters() As SqlParameter) As Integer
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(Sql, cn)
                cmd.Parameters.AddRange(Parameters)
                cn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Class

End Namespace

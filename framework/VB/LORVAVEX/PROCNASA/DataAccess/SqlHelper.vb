Imports System.Data.SqlClient
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Namespace LORVAVEX.PROCNASA.DataAccess

    ''' <summary>
    ''' Runs SQL on SQL Server through System.Data.SqlClient: a text or stored procedure, a connection
    ''' string and, where given, a time limit in seconds (0 = no limit) and the parameters by name.
    ''' </summary>
    Public NotInheritable Class SqlHelper

        Private Const SQL_PORT As Integer = 1433

        Private Sub New()
        End Sub

#Region "Ejecución"
        Private Shared Function CreateCommand(ByVal Connection As SqlConnection, ByVal CommandText As String, ByVal CommandType As CommandType,
                                              ByVal Parameters As Hashtable, ByVal TimeOut As Integer?) As SqlCommand
            Dim oCommand As New SqlCommand(CommandText, Connection) With {.CommandType = CommandType}
            If TimeOut.HasValue Then oCommand.CommandTimeout = TimeOut.Value
            If Parameters IsNot Nothing Then
                For Each oEntry As DictionaryEntry In Parameters
                    oCommand.Parameters.AddWithValue(CStr(oEntry.Key), If(oEntry.Value, DBNull.Value))
                Next
            End If
            Return oCommand
        End Function

        Private Shared Function FillDataSet(ByVal CommandText As String, ByVal CommandType As CommandType, ByVal Parameters As Hashtable,
                                            ByVal ConnectionString As String, ByVal TimeOut As Integer?) As DataSet
            Using oConnection As New SqlConnection(ConnectionString)
                Using oCommand As SqlCommand = CreateCommand(oConnection, CommandText, CommandType, Parameters, TimeOut),
                      oAdapter As New SqlDataAdapter(oCommand)
                    Dim oData As New DataSet()
                    oAdapter.Fill(oData)
                    Return oData
                End Using
            End Using
        End Function

        Private Shared Function FirstTable(ByVal Data As DataSet) As DataTable
            Return If(Data.Tables.Count > 0, Data.Tables(0), New DataTable())
        End Function

        ''' <summary>Runs a query and returns its first result as a table.</summary>
        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal ConnectionString As String) As DataTable
            Return FirstTable(FillDataSet(Sql, CommandType.Text, Nothing, ConnectionString, Nothing))
        End Function

        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataTable
            Return FirstTable(FillDataSet(Sql, CommandType.Text, Nothing, ConnectionString, TimeOut))
        End Function

        ''' <summary>Runs a statement and returns the number of rows it touched.</summary>
        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal ConnectionString As String) As Integer
            Return RunNonQuery(Sql, ConnectionString, Nothing, Nothing)
        End Function

        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal ConnectionString As String, ByVal TimeOut As Integer) As Integer
            Return RunNonQuery(Sql, ConnectionString, Nothing, TimeOut)
        End Function

        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal ConnectionString As String, ByVal Parameters As Hashtable, ByVal TimeOut As Integer) As Integer
            Return RunNonQuery(Sql, ConnectionString, Parameters, TimeOut)
        End Function

        Friend Shared Function RunNonQuery(ByVal Sql As String, ByVal ConnectionString As String, ByVal Parameters As Hashtable, ByVal TimeOut As Integer?) As Integer
            Using oConnection As New SqlConnection(ConnectionString)
                Using oCommand As SqlCommand = CreateCommand(oConnection, Sql, CommandType.Text, Parameters, TimeOut)
                    oConnection.Open()
                    Return oCommand.ExecuteNonQuery()
                End Using
            End Using
        End Function

        ''' <summary>Runs a query and returns the first column of its first row.</summary>
        Public Shared Function ExecuteScalar(ByVal Sql As String, ByVal ConnectionString As String) As Object
            Return RunScalar(Sql, ConnectionString, Nothing, Nothing)
        End Function

        Public Shared Function ExecuteScalar(ByVal Sql As String, ByVal ConnectionString As String, ByVal TimeOut As Integer) As Object
            Return RunScalar(Sql, ConnectionString, Nothing, TimeOut)
        End Function

        Friend Shared Function RunScalar(ByVal Sql As String, ByVal ConnectionString As String, ByVal Parameters As Hashtable, ByVal TimeOut As Integer?) As Object
            Using oConnection As New SqlConnection(ConnectionString)
                Using oCommand As SqlCommand = CreateCommand(oConnection, Sql, CommandType.Text, Parameters, TimeOut)
                    oConnection.Open()
                    Return oCommand.ExecuteScalar()
                End Using
            End Using
        End Function

        ''' <summary>Runs a query with parameters (@name = value) and returns its first result as a table.</summary>
        Friend Shared Function RunQuery(ByVal Sql As String, ByVal Parameters As Hashtable, ByVal ConnectionString As String) As DataTable
            Return FirstTable(FillDataSet(Sql, CommandType.Text, Parameters, ConnectionString, Nothing))
        End Function

        ''' <summary>Runs a stored procedure and returns its first result as a table.</summary>
        Public Shared Function GetTableFromStoredProcedure(ByVal ProcedureName As String, ByVal Parameters As Hashtable, ByVal ConnectionString As String) As DataTable
            Return FirstTable(FillDataSet(ProcedureName, CommandType.StoredProcedure, Parameters, ConnectionString, Nothing))
        End Function

        Public Shared Function GetTableFromStoredProcedure(ByVal ProcedureName As String, ByVal Parameters As Hashtable, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataTable
            Return FirstTable(FillDataSet(ProcedureName, CommandType.StoredProcedure, Parameters, ConnectionString, TimeOut))
        End Function

        ''' <summary>Runs a stored procedure and returns all its results.</summary>
        Public Shared Function GetDataSetFromStoredProcedure(ByVal ProcedureName As String, ByVal Parameters As Hashtable, ByVal ConnectionString As String, ByVal TimeOut As Integer) As DataSet
            Return FillDataSet(ProcedureName, CommandType.StoredProcedure, Parameters, ConnectionString, TimeOut)
        End Function
#End Region

#Region "Conexión"
        ''' <summary>A SQL Server login connection string; with no user, the Windows account.</summary>
        Public Shared Function BuildSQLConnectionString(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As String
            Dim oBuilder As New SqlConnectionStringBuilder() With {
                .DataSource = If(Server, String.Empty),
                .InitialCatalog = If(Database, String.Empty)}
            If String.IsNullOrEmpty(User) Then
                oBuilder.IntegratedSecurity = True
            Else
                oBuilder.UserID = User
                oBuilder.Password = If(Password, String.Empty)
            End If
            Return oBuilder.ConnectionString
        End Function

        ''' <summary>True when a connection with this connection string opens.</summary>
        Public Shared Function VerifyDatabaseConnection(ByVal ConnectionString As String) As Boolean
            If String.IsNullOrEmpty(ConnectionString) Then Return False
            Try
                Using oConnection As New SqlConnection(ConnectionString)
                    oConnection.Open()
                    Return True
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' True when the database opens on the server with this login; otherwise the connection's error is thrown.
        ''' The check's connection is not pooled, so its failure does not fail the opens of the same string that follow.
        ''' </summary>
        Public Shared Function VerifyDatabaseConnection(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As Boolean
            Using oConnection As New SqlConnection(New SqlConnectionStringBuilder(BuildSQLConnectionString(Server, User, Password, Database)) With {.Pooling = False}.ConnectionString)
                oConnection.Open()
            End Using
            Return True
        End Function

        ''' <summary>True when the database opens on the server with the Windows account; otherwise the connection's error is thrown.</summary>
        Public Shared Function VerifyDatabaseConnectionWithWindowsAuth(ByVal Server As String, ByVal Database As String) As Boolean
            Return VerifyDatabaseConnection(Server, Nothing, Nothing, Database)
        End Function

        ''' <summary>
        ''' The time the last backup of the database ended, read from msdb on the server of the
        ''' project in use (GLOBAL.CONFIG); DateTime.MinValue when it has none.
        ''' </summary>
        Public Shared Function VerifyLastBackup(ByVal Database As String) As DateTime
            Dim oParams As New Hashtable From {{"@Database", Database}}
            Dim oResult As Object = RunScalar("SELECT MAX(backup_finish_date) FROM msdb.dbo.backupset WHERE database_name = @Database",
                                                  [GLOBAL].CONFIG.SystemConnectionString, oParams, Nothing)
            If oResult Is Nothing OrElse IsDBNull(oResult) Then Return DateTime.MinValue
            Return CDate(oResult)
        End Function

        ''' <summary>
        ''' True when the SQL Server host answers within TimeOut seconds: to a ping, or else on the
        ''' server's TCP port (the one after a comma, or 1433).
        ''' </summary>
        Public Shared Function IsHostAvailable(ByVal Server As String, ByVal TimeOut As Integer) As Boolean
            If String.IsNullOrWhiteSpace(Server) Then Return False
            Dim sHost As String = Server.Trim()
            If sHost.StartsWith("tcp:", StringComparison.OrdinalIgnoreCase) Then sHost = sHost.Substring(4)
            Dim iPort As Integer = SQL_PORT
            Dim iComma As Integer = sHost.IndexOf(","c)
            If iComma >= 0 Then
                Integer.TryParse(sHost.Substring(iComma + 1).Trim(), iPort)
                sHost = sHost.Substring(0, iComma)
            End If
            Dim iSlash As Integer = sHost.IndexOf("\"c)
            If iSlash >= 0 Then sHost = sHost.Substring(0, iSlash)
            If sHost = "." OrElse sHost = "(local)" OrElse sHost = String.Empty Then sHost = "localhost"
            Dim iMilliseconds As Integer = Math.Max(1, TimeOut) * 1000

            Try
                Using oPing As New Ping()
                    If oPing.Send(sHost, iMilliseconds).Status = IPStatus.Success Then Return True
                End Using
            Catch ex As Exception
            End Try
            Try
                Using oClient As New TcpClient()
                    Dim oConnect As IAsyncResult = oClient.BeginConnect(sHost, iPort, Nothing, Nothing)
                    If oConnect.AsyncWaitHandle.WaitOne(iMilliseconds) AndAlso oClient.Connected Then
                        oClient.EndConnect(oConnect)
                        Return True
                    End If
                End Using
            Catch ex As Exception
            End Try
            Return False
        End Function
#End Region

    End Class

End Namespace

Imports System.Data.SqlClient

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The few SQL calls the project classes make: a statement with its parameters (@name, value
    ''' pairs) against one connection string.
    ''' </summary>
    Friend Module CLS_SqlCommands

        Private Function CreateCommand(ByVal Connection As SqlConnection, ByVal Sql As String, ByVal Parameters As Object()) As SqlCommand
            Dim Command As New SqlCommand(Sql, Connection) With {.CommandTimeout = 0}
            For i As Integer = 0 To Parameters.Length - 2 Step 2
                Command.Parameters.AddWithValue(CStr(Parameters(i)), If(Parameters(i + 1), DBNull.Value))
            Next
            Return Command
        End Function

        Friend Function ExecuteNonQuery(ByVal ConnectionString As String, ByVal Sql As String, ByVal ParamArray Parameters As Object()) As Integer
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                Using Command As SqlCommand = CreateCommand(Connection, Sql, Parameters)
                    Return Command.ExecuteNonQuery()
                End Using
            End Using
        End Function

        Friend Function ExecuteScalar(ByVal ConnectionString As String, ByVal Sql As String, ByVal ParamArray Parameters As Object()) As Object
            Using Connection As New SqlConnection(ConnectionString)
                Connection.Open()
                Using Command As SqlCommand = CreateCommand(Connection, Sql, Parameters)
                    Return Command.ExecuteScalar()
                End Using
            End Using
        End Function

        Friend Function ExecuteDataTable(ByVal ConnectionString As String, ByVal Sql As String, ByVal ParamArray Parameters As Object()) As DataTable
            Using Connection As New SqlConnection(ConnectionString)
                Using Command As SqlCommand = CreateCommand(Connection, Sql, Parameters), Adapter As New SqlDataAdapter(Command)
                    Dim Table As New DataTable()
                    Adapter.Fill(Table)
                    Return Table
                End Using
            End Using
        End Function

        ''' <summary>A connection string for a login, or for the Windows account when User is empty.</summary>
        Friend Function BuildConnectionString(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String) As String
            Return New CHK_NET.EntityObjects.CLS_SQLConnectionInfo(Server, User, Password, Database).GetConnectionString()
        End Function

        ''' <summary>Creates an empty database on the server when it has none by that name (the name travels as a parameter).</summary>
        Friend Sub CreateDatabase(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String)
            ExecuteNonQuery(BuildConnectionString(Server, User, Password, "master"),
                            "DECLARE @Sql NVARCHAR(MAX) = N'CREATE DATABASE ' + QUOTENAME(@Database); IF DB_ID(@Database) IS NULL EXEC (@Sql);",
                            "@Database", Database)
        End Sub

    End Module

End Namespace

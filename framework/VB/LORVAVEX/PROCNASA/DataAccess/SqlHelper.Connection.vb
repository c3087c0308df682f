Imports System.Data.SqlClient

Namespace LORVAVEX.PROCNASA.DataAccess

    ''' <summary>
    ''' SqlHelper on a connection (or transaction) the caller already holds, as the bulk import does
    ''' between its SqlBulkCopy steps: a closed connection is opened for the call and closed again.
    ''' </summary>
    Partial Class SqlHelper

#Region "Ejecución en una conexión abierta"
        Private Shared Function RunOnConnection(Of T)(ByVal Connection As SqlConnection, ByVal Run As Func(Of T)) As T
            Dim bOpened As Boolean = False
            If Connection.State <> ConnectionState.Open Then
                Connection.Open()
                bOpened = True
            End If
            Try
                Return Run()
            Finally
                If bOpened Then Connection.Close()
            End Try
        End Function

        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal Connection As SqlConnection) As Integer
            Return ExecuteNonQuery(Sql, Connection, Nothing, Nothing)
        End Function

        Public Shared Function ExecuteNonQuery(ByVal Sql As String, ByVal Connection As SqlConnection, ByVal Parameters As Hashtable, ByVal TimeOut As Integer?) As Integer
            Return RunOnConnection(Connection, Function()
                                                   Using oCommand As SqlCommand = CreateCommand(Connection, Sql, CommandType.Text, Parameters, TimeOut)
                                                       Return oCommand.ExecuteNonQuery()
                                                   End Using
                                               End Function)
        End Function

        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal Connection As SqlConnection) As DataTable
            Return RunOnConnection(Connection, Function()
                                                   Using oCommand As SqlCommand = CreateCommand(Connection, Sql, CommandType.Text, Nothing, Nothing),
                                                         oAdapter As New SqlDataAdapter(oCommand)
                                                       Dim oData As New DataTable()
                                                       oAdapter.Fill(oData)
                                                       Return oData
                                                   End Using
                                               End Function)
        End Function

        Public Shared Function ExecuteDatatable(ByVal Sql As String, ByVal Transaction As SqlTransaction) As DataTable
            Using oCommand As SqlCommand = CreateCommand(Transaction.Connection, Sql, CommandType.Text, Nothing, Nothing),
                  oAdapter As New SqlDataAdapter(oCommand)
                oCommand.Transaction = Transaction
                Dim oData As New DataTable()
                oAdapter.Fill(oData)
                Return oData
            End Using
        End Function
#End Region

    End Class

End Namespace

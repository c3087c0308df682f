Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Framework

    ''' <summary>PROCNASA's SqlHelper: the check that a new database's name is free.</summary>
    Public Class SqlHelperTests

        <Fact>
        Public Sub FreeNameCheckSharesNoPoolWithTheOpenThatFollowsTheCreation()
            ' A server that counts each connection and closes it at once, so every open fails.
            Dim Listener As New TcpListener(IPAddress.Loopback, 0)
            Listener.Start()
            Dim Reached As Integer = 0
            Dim Server As New Thread(Sub()
                                         Try
                                             Do
                                                 Using Client As TcpClient = Listener.AcceptTcpClient()
                                                     Interlocked.Increment(Reached)
                                                 End Using
                                             Loop
                                         Catch ex As Exception
                                         End Try
                                     End Sub) With {.IsBackground = True}
            Server.Start()
            Dim sServer As String = "127.0.0.1," & CType(Listener.LocalEndpoint, IPEndPoint).Port
            Try
                Assert.ThrowsAny(Of SqlException)(Function() SqlHelper.VerifyDatabaseConnection(sServer, "sa", "x", "PassNueva"))
                ' As CLS_Project opens the database right after CREATE DATABASE: pooled, the same server, login and name.
                Using Connection As New SqlConnection(SqlHelper.BuildSQLConnectionString(sServer, "sa", "x", "PassNueva"))
                    Assert.ThrowsAny(Of SqlException)(Sub() Connection.Open())
                End Using

                Assert.Equal(2, Interlocked.CompareExchange(Reached, 0, 0))
            Finally
                Listener.Stop()
            End Try
        End Sub

    End Class

End Namespace

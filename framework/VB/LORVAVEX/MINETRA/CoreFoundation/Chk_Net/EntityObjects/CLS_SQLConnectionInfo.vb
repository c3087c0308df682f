Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

    ''' <summary>
    ''' Where one database lives: server, login and database name. An empty user means Windows
    ''' authentication.
    ''' </summary>
    Public Class CLS_SQLConnectionInfo

        Public Sub New(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal Database As String)
            Me.Server = Server
            Me.User = User
            Me.Password = Password
            Me.Database = Database
        End Sub

        Public Property Server As String
        Public Property User As String
        Public Property Password As String
        Public Property Database As String

        Public Function GetConnectionString(Optional ByVal OtherDatabase As String = Nothing) As String
            Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder()
            builder.DataSource = Server
            builder.InitialCatalog = If(OtherDatabase, Database)
            If String.IsNullOrEmpty(User) Then
                builder.IntegratedSecurity = True
            Else
                builder.UserID = User
                builder.Password = Password
            End If
            Return builder.ConnectionString
        End Function

    End Class

End Namespace

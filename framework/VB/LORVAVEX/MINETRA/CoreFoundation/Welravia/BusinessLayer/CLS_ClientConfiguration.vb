Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Welravia.BusinessLayer

    ''' <summary>
    ''' The client's name and proxy of the project in use ([GLOBAL].CONFIG). They are the same
    ''' values as in the Estuder client configuration, so both products see one proxy.
    ''' </summary>
    Public Class CLS_ClientConfiguration

        Private ReadOnly Property ConnectionString As String
            Get
                Return [GLOBAL].CONFIG.EstuderConnectionString
            End Get
        End Property

        ''' <summary>The configuration; Nothing when the project has none.</summary>
        Public Function GetConfig() As CLS_WelraviaConfigurationInfo
            Dim Table As DataTable = ExecuteDataTable(ConnectionString,
                "SELECT ClientName, ProxyServer, ProxyPort, ProxyLogin, ProxyPass, ProxyDomain FROM dbo.ClientConfiguration WHERE Id = 1")
            If Table.Rows.Count = 0 Then Return Nothing
            Dim Row As DataRow = Table.Rows(0)
            Dim Text = Function(Column As String) If(IsDBNull(Row(Column)), String.Empty, CStr(Row(Column)))
            Return New CLS_WelraviaConfigurationInfo With {
                .ClientName = Text("ClientName"), .ProxyServer = Text("ProxyServer"), .ProxyPort = CInt(Row("ProxyPort")),
                .ProxyLogin = Text("ProxyLogin"), .ProxyPass = Text("ProxyPass"), .ProxyDomain = Text("ProxyDomain")}
        End Function

        Public Function Save(ByVal Config As CLS_WelraviaConfigurationInfo) As Boolean
            ExecuteNonQuery(ConnectionString,
"UPDATE dbo.ClientConfiguration SET ClientName = @ClientName, ProxyServer = @ProxyServer, ProxyPort = @ProxyPort,
    ProxyLogin = @ProxyLogin, ProxyPass = @ProxyPass, ProxyDomain = @ProxyDomain WHERE Id = 1;",
                "@ClientName", Config.ClientName, "@ProxyServer", Config.ProxyServer, "@ProxyPort", Config.ProxyPort,
                "@ProxyLogin", Config.ProxyLogin, "@ProxyPass", Config.ProxyPass, "@ProxyDomain", Config.ProxyDomain)
            Return True
        End Function

    End Class

End Namespace

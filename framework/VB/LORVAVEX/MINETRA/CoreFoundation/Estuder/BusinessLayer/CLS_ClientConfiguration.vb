Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The client configuration of the project in use ([GLOBAL].CONFIG), one row of its Estuder
    ''' database.
    ''' </summary>
    Public Class CLS_ClientConfiguration

        Private ReadOnly Property ConnectionString As String
            Get
                Return [GLOBAL].CONFIG.EstuderConnectionString
            End Get
        End Property

        ''' <summary>The configuration; Nothing when the project has none.</summary>
        Public Function GetConfig() As CLS_EstuderConfigurationInfo
            Dim Table As DataTable = ExecuteDataTable(ConnectionString, "SELECT * FROM dbo.ClientConfiguration WHERE Id = 1")
            If Table.Rows.Count = 0 Then Return Nothing
            Dim Row As DataRow = Table.Rows(0)
            Dim Text = Function(Column As String) If(IsDBNull(Row(Column)), String.Empty, CStr(Row(Column)))
            Return New CLS_EstuderConfigurationInfo With {
                .ClientName = Text("ClientName"), .AdministratorEmail = Text("AdministratorEmail"),
                .SmtpServer = Text("SmtpServer"), .SmtpPort = CInt(Row("SmtpPort")), .SmtpLogin = Text("SmtpLogin"),
                .SmtpPass = Text("SmtpPass"), .SmtpSSL = CBool(Row("SmtpSSL")),
                .ProxyServer = Text("ProxyServer"), .ProxyPort = CInt(Row("ProxyPort")), .ProxyLogin = Text("ProxyLogin"),
                .ProxyPass = Text("ProxyPass"), .ProxyDomain = Text("ProxyDomain"),
                .BackupNotification = CBool(Row("BackupNotification")),
                .BackupFrecuency = CType(CInt(Row("BackupFrecuency")), CLS_EstuderConfigurationInfo.backupsFrecuency)}
        End Function

        ''' <summary>The menu option type the client's satellites hang from (0: none).</summary>
        Public Function GetOptionType() As Integer
            Dim Value As Object = ExecuteScalar(ConnectionString, "SELECT OptionTypeId FROM dbo.ClientConfiguration WHERE Id = 1")
            Return If(Value Is Nothing OrElse IsDBNull(Value), 0, CInt(Value))
        End Function

        ''' <summary>Clears the option type once its menu is gone.</summary>
        Public Function UpdateOptionTypeId() As Boolean
            ExecuteNonQuery(ConnectionString, "UPDATE dbo.ClientConfiguration SET OptionTypeId = @OptionTypeId WHERE Id = 1", "@OptionTypeId", 0)
            Return True
        End Function

    End Class

End Namespace

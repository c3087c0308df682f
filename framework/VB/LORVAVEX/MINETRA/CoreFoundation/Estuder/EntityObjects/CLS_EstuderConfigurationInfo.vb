Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>
    ''' The client configuration of a project (its Estuder database): the client's name, the mail
    ''' server for notices, the network proxy and the backup policy.
    ''' </summary>
    Public Class CLS_EstuderConfigurationInfo

        ''' <summary>
        ''' How often a satellite update backs the project up first. Not set: no backup; once
        ''' (una vez): always; daily (diario): unless one was made today. The update wizard of
        ''' version 2 reads the same three values as Daily, Weekly and Monthly.
        ''' </summary>
        Public Enum backupsFrecuency
            _NotSet = 0
            _UnaVez = 1
            _Diario = 2
            Daily = _NotSet
            Weekly = _UnaVez
            Monthly = _Diario
        End Enum

        Public Property ClientName As String
        Public Property AdministratorEmail As String
        Public Property SmtpServer As String
        Public Property SmtpPort As Integer
        Public Property SmtpLogin As String
        Public Property SmtpPass As String
        Public Property SmtpSSL As Boolean
        Public Property ProxyServer As String
        Public Property ProxyPort As Integer
        Public Property ProxyLogin As String
        Public Property ProxyPass As String
        Public Property ProxyDomain As String
        Public Property BackupNotification As Boolean
        Public Property BackupFrecuency As backupsFrecuency

    End Class

End Namespace

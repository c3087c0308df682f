Namespace LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects

    ''' <summary>The client's name and network proxy, as the Welravia programs read them.</summary>
    Public Class CLS_WelraviaConfigurationInfo

        Public Property ClientName As String
        Public Property ProxyServer As String
        Public Property ProxyPort As Integer
        Public Property ProxyLogin As String
        Public Property ProxyPass As String
        Public Property ProxyDomain As String

    End Class

End Namespace

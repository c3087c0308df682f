Imports System.Xml.Serialization

Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService

    ''' <summary>
    ''' The SOAP header the licence server reads the caller's credentials from.
    ''' </summary>
    <XmlType([Namespace]:="http://tempuri.org/"), XmlRoot([Namespace]:="http://tempuri.org/", IsNullable:=False)>
    Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader

        Public Property UserName As String
        Public Property Password As String
    End Class

    ''' <summary>A licence as the licence server sends it (same shape as 003's LicenseService2012).</summary>
    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_LicenseInfo
        Public Property Id As Integer
        Public Property SerialKey As String
        Public Property ClientId As Integer
        Public Property CreationDate As Date
        Public Property ExpirationDate As Date
        Public Property MaximumProjects As Integer
        Public Property MaximumUsers As Integer
        Public Property LicenseKey As String
        Public Property SecurityCode As String
        Public Property Email As String
    End Class

    ''' <summary>A project as the licence server sends it. EstuderDatabsase is the server's own spelling.</summary>
    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ProjectInfo
        Public Property Id As Integer
        Public Property ClientId As Integer
        Public Property PasswordServer As String
        Public Property EstuderServer As String
        Public Property EbookServer As String
        Public Property PasswordDatabase As String
        Public Property EstuderDatabsase As String
        Public Property EbookDatabase As String
        Public Property PasswordUser As String
        Public Property EstuderUser As String
        Public Property EbookUser As String
        Public Property PasswordPassword As String
        Public Property EstuderPassword As String
        Public Property EbookPassword As String
        Public Property ConfigurationName As String
        Public Property CreationDate As Date
        Public Property LicenseId As Integer
        Public Property ProjectCode As String
        Public Property ProductVersion As String
        Public Property LicenseObjectId As String
        Public Property SerialKey As String
    End Class

    ''' <summary>The database server the licence server proposes for new projects.</summary>
    <XmlType([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ServerInfo
        Public Property Server As String
        Public Property UserName As String
        Public Property Password As String
    End Class

End Namespace

' The DbMinetraWS web reference (SOAP client of the DbMinetra service), which was missing: the three web methods and
' the three classes that xCNC300010 uses. Its address is the setting CHK_NETWinForms_DbMinetraWS_Service.
Namespace DbMinetraWS

    <System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.MySettings.Default.CHK_NETWinForms_DbMinetraWS_Service
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDbMinetraConnection", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function SaveDbMinetraConnection(ByVal SerialKey As String, ByVal LicenseId As Integer, ByVal ConnectionInfo As CLS_SQLConnectionInfo) As Integer
            Dim results() As Object = Me.Invoke("SaveDbMinetraConnection", New Object() {SerialKey, LicenseId, ConnectionInfo})
            Return CType(results(0), Integer)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveLicence", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function SaveLicence(ByVal LicenseInfo As CLS_LicenseInfo) As Integer
            Dim results() As Object = Me.Invoke("SaveLicence", New Object() {LicenseInfo})
            Return CType(results(0), Integer)
        End Function

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveRootUser", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>
        Public Function SaveRootUser(ByVal SerialKey As String, ByVal UserInfo As CLS_SuperUserInfo) As Integer
            Dim results() As Object = Me.Invoke("SaveRootUser", New Object() {SerialKey, UserInfo})
            Return CType(results(0), Integer)
        End Function
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class CLS_SQLConnectionInfo
        Public Property Server As String
        Public Property UserName As String
        Public Property Password As String
        Public Property Database As String
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class CLS_LicenseInfo
        Public Property ClientId As Integer
        Public Property SerialKey As String
        Public Property MaximumProjects As Integer
        Public Property MaximumUsers As Integer
        Public Property ExpirationDate As Date
    End Class

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class CLS_SuperUserInfo
        Public Property Initials As String
        Public Property Name As String
        Public Property Password As String
        Public Property Login As String
        Public Property Email As String
        Public Property Telefono As String
    End Class

End Namespace

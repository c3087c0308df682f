Imports System.Web.Services
Imports System.Web.Services.Description
Imports System.Web.Services.Protocols

Namespace LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService

    ''' <summary>
    ''' SOAP client of the licence server (the service 003 reaches through LicenseService2012).
    ''' Its address is the setting MinetraLicenseService_Service. A fault from the server comes
    ''' back as SoapException and an absent server as WebException: nothing here answers for it.
    ''' </summary>
    <WebServiceBinding(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/")>
    Public Class Service
        Inherits SoapHttpClientProtocol

        Public Sub New()
            MyBase.New()
            Me.Url = Settings.Default.MinetraLicenseService_Service
        End Sub

        Public Property AuthSoapHdValue As AuthSoapHd

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function HelloWorld() As String
            Return CType(Me.Invoke("HelloWorld", New Object() {})(0), String)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            Return CType(Me.Invoke("CreateProject", New Object() {ProjectInfo})(0), Integer)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/UpdateProjectVersion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function UpdateProjectVersion(ByVal ProjectId As Integer, ByVal ProductVersion As String) As Boolean
            Return CType(Me.Invoke("UpdateProjectVersion", New Object() {ProjectId, ProductVersion})(0), Boolean)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/GetProjects", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetProjects(ByVal SerialKey As String) As CLS_ProjectInfo()
            Return CType(Me.Invoke("GetProjects", New Object() {SerialKey})(0), CLS_ProjectInfo())
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/GetLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            Return CType(Me.Invoke("GetLicense", New Object() {SerialKey})(0), CLS_LicenseInfo)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/CanCreateNewProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            Return CType(Me.Invoke("CanCreateNewProject", New Object() {SerialKey})(0), Boolean)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/VerifyLicenseExpiration", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function VerifyLicenseExpiration(ByVal SerialKey As String) As String
            Return CType(Me.Invoke("VerifyLicenseExpiration", New Object() {SerialKey})(0), String)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/SaveSecurityInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            Return CType(Me.Invoke("SaveSecurityInfo", New Object() {LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer})(0), Boolean)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/RecoverSecurityCode", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            Return CType(Me.Invoke("RecoverSecurityCode", New Object() {LicenseId})(0), Boolean)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/GetMinetraConnectionInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetMinetraConnectionInfo() As CLS_ServerInfo
            Return CType(Me.Invoke("GetMinetraConnectionInfo", New Object() {})(0), CLS_ServerInfo)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            Return CType(Me.Invoke("DeleteProject", New Object() {ProjectId})(0), Boolean)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/GetProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Return CType(Me.Invoke("GetProject", New Object() {ProjectId})(0), CLS_ProjectInfo)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/RegisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function RegisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Long
            Return CType(Me.Invoke("RegisterSatellite", New Object() {ProjectId, ProgramCode})(0), Long)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/UnregisterSatellite", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function UnregisterSatellite(ByVal ProjectId As Decimal, ByVal ProgramCode As String) As Boolean
            Return CType(Me.Invoke("UnregisterSatellite", New Object() {ProjectId, ProgramCode})(0), Boolean)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/SatelliteSerialIsValidForRegister", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
            Return CType(Me.Invoke("SatelliteSerialIsValidForRegister", New Object() {ProgramCode, SerialKey})(0), String)
        End Function

        <SoapHeader("AuthSoapHdValue"), SoapDocumentMethod("http://tempuri.org/RegisterSatelliteSerialKey", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            Return CType(Me.Invoke("RegisterSatelliteSerialKey", New Object() {ProjectId, ProgramCode, SerialKey})(0), Boolean)
        End Function

    End Class

    ''' <summary>
    ''' The client's settings (section LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Settings
    ''' of applicationSettings in the program's .config). The default is the stand-in on this machine.
    ''' </summary>
    Friend NotInheritable Class Settings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As Settings = CType(Synchronized(New Settings()), Settings)

        Public Shared ReadOnly Property [Default] As Settings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSetting(),
         Global.System.Configuration.DefaultSettingValue("http://127.0.0.1:8701/LicenseService/Service.asmx"),
         Global.System.Configuration.SpecialSetting(Global.System.Configuration.SpecialSetting.WebServiceUrl)>
        Public ReadOnly Property MinetraLicenseService_Service As String
            Get
                Return CType(Me("MinetraLicenseService_Service"), String)
            End Get
        End Property
    End Class

End Namespace

Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Framework

    ''' <summary>What CLS_LicenseServiceProxy answers when no licence server answers at all.</summary>
    Public Class CoreFoundationLicenseServiceProxyTests

        <Fact>
        Public Sub AbsentServerThrows()
            Dim Settings As Object = GetType(CLS_LicenseServiceProxy).Assembly _
                .GetType("LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Settings").GetProperty("Default").GetValue(Nothing)
            Dim Address As String = CStr(Settings("MinetraLicenseService_Service"))
            Settings("MinetraLicenseService_Service") = "http://127.0.0.1:9/LicenseService/Service.asmx"
            Try
                Dim Proxy As New CLS_LicenseServiceProxy()
                Assert.Throws(Of WebException)(Function() Proxy.LicenseServiceActive())
                Assert.Throws(Of WebException)(Function() Proxy.GetLicense("ABCDEFGHI-ABCDEFGHI"))
                Assert.Throws(Of WebException)(Function() Proxy.CanCreateNewProject("ABCDEFGHI-ABCDEFGHI"))
            Finally
                Settings("MinetraLicenseService_Service") = Address
            End Try
        End Sub

    End Class

End Namespace

Imports System.IO
Imports System.Net
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

Namespace Framework

    ''' <summary>
    ''' What CLS_LicenseServiceProxy answers when the licence server refuses (the stand-in of
    ''' stubs/Servers/License, served here) and when no server answers at all.
    ''' </summary>
    <Collection("LicenseServer")>
    Public Class CoreFoundationLicenseServiceProxyTests
        Implements IDisposable

        Private ReadOnly Listener As HttpListener

        Public Sub New()
            Dim Root As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Do Until Root Is Nothing OrElse File.Exists(Path.Combine(Root.FullName, "ChkNet.sln"))
                Root = Root.Parent
            Loop
            Dim Service As Object = Assembly.LoadFrom(Path.Combine(Root.FullName, "stubs", "Servers", "bin", "Debug", "StandInServers.exe")) _
                                            .CreateInstance("StandInServers.License.LicenseService")
            Listener = New HttpListener()
            Listener.Prefixes.Add(CStr(CallByName(Service, "Prefix", CallType.Get)))
            Try
                Listener.Start()
            Catch ' the port is taken: the stand-in already runs there
                Listener = Nothing
                Return
            End Try
            Dim Worker As New Threading.Thread(
                Sub()
                    While Listener.IsListening
                        Try
                            Dim Context As HttpListenerContext = Listener.GetContext()
                            Service.Handle(Context)
                            Context.Response.Close()
                        Catch
                        End Try
                    End While
                End Sub) With {.IsBackground = True}
            Worker.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Listener IsNot Nothing Then Listener.Close()
        End Sub

        <Fact>
        Public Sub RefusedLicenceIsNeitherFoundNorValid()
            Dim Proxy As New CLS_LicenseServiceProxy()

            Assert.True(Proxy.LicenseServiceActive())
            Assert.Null(Proxy.GetLicense("ABCDEFGHI-ABCDEFGHI"))
            Assert.Throws(Of Exception)(Function() Proxy.ValidateLicense(New CLS_LicenseInfo With {.SerialKey = "ABCDEFGHI-ABCDEFGHI", .ExpirationDate = Date.Today.AddYears(1)}))
            Assert.False(Proxy.CanCreateNewProject("ABCDEFGHI-ABCDEFGHI"))
            Assert.Empty(Proxy.GetProjects("ABCDEFGHI-ABCDEFGHI"))
            Assert.NotEmpty(Proxy.SatelliteSerialIsValidForRegister("AuditaNET", "1234 5678 9012 3456"))
            Assert.False(Proxy.RegisterSatelliteSerialKey(1, "AuditaNET", "1234 5678 9012 3456"))
            Assert.ThrowsAny(Of Exception)(Function() Proxy.CreateProject(New CLS_ProjectInfo With {.ConfigurationName = "Nuevo"}))
        End Sub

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

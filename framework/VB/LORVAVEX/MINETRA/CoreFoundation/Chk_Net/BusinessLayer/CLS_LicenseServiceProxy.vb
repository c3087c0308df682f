Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports WS = LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The program's way to the licence server named in the settings (MinetraLicenseService).
    ''' Every licence decision is the server's: what it refuses is refused here, and when it cannot
    ''' be reached the call throws. Nothing is decided or issued locally.
    ''' </summary>
    Public Class CLS_LicenseServiceProxy

        ''' <summary>The binding the forms ask for. All three reach the same licence server.</summary>
        Public Enum eActiveService
            NetTcpBinding
            AdeptoSerialKey
            wsCHK_NET
        End Enum

        Public Property ActiveService As eActiveService = eActiveService.wsCHK_NET

        ''' <summary>The HTTP proxy to go through, when the network needs one.</summary>
        Public Property Proxy As Net.WebProxy

#Region " Service "

        Private Function GetService() As WS.Service
            Dim Service As New WS.Service()
            If Proxy IsNot Nothing Then
                Service.Proxy = Proxy
            End If
            Return Service
        End Function

        ''' <summary>True when the server answers; throws when it cannot be reached.</summary>
        Public Function LicenseServiceActive() As Boolean
            Using Service As WS.Service = GetService()
                Return Service.HelloWorld() IsNot Nothing
            End Using
        End Function

#End Region

#Region " Licences "

        Public Function GetLicense(ByVal SerialKey As String) As CLS_LicenseInfo
            Using Service As WS.Service = GetService()
                Dim License As WS.CLS_LicenseInfo = Service.GetLicense(SerialKey)
                If License Is Nothing Then Return Nothing
                Return New CLS_LicenseInfo With {.Id = License.Id, .ClientId = License.ClientId, .SerialKey = License.SerialKey,
                                                 .LicenseKey = License.LicenseKey, .SecurityCode = License.SecurityCode, .Email = License.Email,
                                                 .MaximumProjects = License.MaximumProjects, .MaximumUsers = License.MaximumUsers,
                                                 .ExpirationDate = License.ExpirationDate}
            End Using
        End Function

        ''' <summary>
        ''' The server tells whether the licence is still in force: any text it answers is the reason
        ''' it is not, and is thrown. A licence past its expiration date is refused as well.
        ''' </summary>
        Public Function ValidateLicense(ByVal LicenseInfo As CLS_LicenseInfo) As Boolean
            If LicenseInfo Is Nothing OrElse String.IsNullOrEmpty(LicenseInfo.SerialKey) Then
                Throw New Exception("No se ha indicado la licencia a validar.")
            End If
            Using Service As WS.Service = GetService()
                Dim Reason As String = Service.VerifyLicenseExpiration(LicenseInfo.SerialKey)
                If Not String.IsNullOrEmpty(Reason) Then
                    Throw New Exception(Reason)
                End If
            End Using
            If LicenseInfo.ExpirationDate < Date.Today Then
                Throw New Exception(String.Format("La licencia expiró el {0}.", LicenseInfo.ExpirationDate.ToShortDateString()))
            End If
            Return True
        End Function

        Public Function CanCreateNewProject(ByVal SerialKey As String) As Boolean
            Using Service As WS.Service = GetService()
                Return Service.CanCreateNewProject(SerialKey)
            End Using
        End Function

        Public Function SaveSecurityInfo(ByVal LicenseId As Integer, ByVal SecurityCode As String, ByVal Email As String, ByVal SecretQuestion As String, ByVal SecretAnswer As String) As Boolean
            Using Service As WS.Service = GetService()
                Return Service.SaveSecurityInfo(LicenseId, SecurityCode, Email, SecretQuestion, SecretAnswer)
            End Using
        End Function

        Public Function RecoverSecurityCode(ByVal LicenseId As Integer) As Boolean
            Using Service As WS.Service = GetService()
                Return Service.RecoverSecurityCode(LicenseId)
            End Using
        End Function

        Public Function GetMinetraConnectionInfo() As eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo
            Using Service As WS.Service = GetService()
                Dim ServerInfo As WS.CLS_ServerInfo = Service.GetMinetraConnectionInfo()
                If ServerInfo Is Nothing Then Return Nothing
                Return New eBook.EntityObjects.InternalBooks.CLS_DatabaseConnectionInfo With {.Server = ServerInfo.Server, .UserName = ServerInfo.UserName, .Password = ServerInfo.Password}
            End Using
        End Function

#End Region

#Region " Projects "

        Public Function GetProjects(ByVal SerialKey As String) As List(Of CLS_ProjectInfo)
            Using Service As WS.Service = GetService()
                Dim Projects As New List(Of CLS_ProjectInfo)
                Dim Found() As WS.CLS_ProjectInfo = Service.GetProjects(SerialKey)
                If Found IsNot Nothing Then
                    For Each Project As WS.CLS_ProjectInfo In Found
                        Projects.Add(ToProjectInfo(Project))
                    Next
                End If
                Return Projects
            End Using
        End Function

        Public Function GetProject(ByVal ProjectId As Integer) As CLS_ProjectInfo
            Using Service As WS.Service = GetService()
                Return ToProjectInfo(Service.GetProject(ProjectId))
            End Using
        End Function

        ''' <summary>Registers the project with the server and returns the Id the server gives it.</summary>
        Public Function CreateProject(ByVal ProjectInfo As CLS_ProjectInfo) As Integer
            Using Service As WS.Service = GetService()
                Return Service.CreateProject(ToServiceProjectInfo(ProjectInfo))
            End Using
        End Function

        Public Function UpdateProjectVersion(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Using Service As WS.Service = GetService()
                Return Service.UpdateProjectVersion(ProjectInfo.Id, ProjectInfo.Exe_Version)
            End Using
        End Function

        Public Function DeleteProject(ByVal ProjectInfo As CLS_ProjectInfo) As Boolean
            Using Service As WS.Service = GetService()
                Return Service.DeleteProject(ProjectInfo.Id)
            End Using
        End Function

        Private Shared Function ToProjectInfo(ByVal Project As WS.CLS_ProjectInfo) As CLS_ProjectInfo
            If Project Is Nothing Then Return Nothing
            Return New CLS_ProjectInfo With {.Id = Project.Id, .ClientId = Project.ClientId, .ConfigurationName = Project.ConfigurationName,
                .CreationDate = Project.CreationDate, .ProjectKey = Project.ProjectCode, .Exe_Version = Project.ProductVersion,
                .IdSerial = Project.LicenseId, .LicenseObjectId = Project.LicenseObjectId, .LicenseSerial = Project.SerialKey,
                .PasswordServer = Project.PasswordServer, .PasswordUser = Project.PasswordUser, .PasswordPassword = Project.PasswordPassword, .PasswordDatabase = Project.PasswordDatabase,
                .EstuderServer = Project.EstuderServer, .EstuderUser = Project.EstuderUser, .EstuderPassword = Project.EstuderPassword, .EstuderDatabase = Project.EstuderDatabsase,
                .EbookServer = Project.EbookServer, .EbookUser = Project.EbookUser, .EbookPassword = Project.EbookPassword, .EbookDatabase = Project.EbookDatabase}
        End Function

        Private Shared Function ToServiceProjectInfo(ByVal Project As CLS_ProjectInfo) As WS.CLS_ProjectInfo
            Return New WS.CLS_ProjectInfo With {.Id = Project.Id, .ClientId = Project.ClientId, .ConfigurationName = Project.ConfigurationName,
                .CreationDate = Project.CreationDate, .ProjectCode = Project.ProjectKey, .ProductVersion = Project.Exe_Version,
                .LicenseId = Project.IdSerial, .LicenseObjectId = Project.LicenseObjectId, .SerialKey = Project.LicenseSerial,
                .PasswordServer = Project.PasswordServer, .PasswordUser = Project.PasswordUser, .PasswordPassword = Project.PasswordPassword, .PasswordDatabase = Project.PasswordDatabase,
                .EstuderServer = Project.EstuderServer, .EstuderUser = Project.EstuderUser, .EstuderPassword = Project.EstuderPassword, .EstuderDatabsase = Project.EstuderDatabase,
                .EbookServer = Project.EbookServer, .EbookUser = Project.EbookUser, .EbookPassword = Project.EbookPassword, .EbookDatabase = Project.EbookDatabase}
        End Function

#End Region

#Region " Satellites "

        Public Function RegisterSatellite(ByVal ProjectId As Integer, ByVal ProgramCode As String) As Long
            Using Service As WS.Service = GetService()
                Return Service.RegisterSatellite(ProjectId, ProgramCode)
            End Using
        End Function

        Public Function UnregisterSatellite(ByVal ProjectId As Integer, ByVal ProgramCode As String) As Boolean
            Using Service As WS.Service = GetService()
                Return Service.UnregisterSatellite(ProjectId, ProgramCode)
            End Using
        End Function

        ''' <summary>Empty when the server accepts the key; otherwise the server's reason.</summary>
        Public Function SatelliteSerialIsValidForRegister(ByVal ProgramCode As String, ByVal SerialKey As String) As String
            Using Service As WS.Service = GetService()
                Return Service.SatelliteSerialIsValidForRegister(ProgramCode, SerialKey)
            End Using
        End Function

        Public Function RegisterSatelliteSerialKey(ByVal ProjectId As Integer, ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            Using Service As WS.Service = GetService()
                Return Service.RegisterSatelliteSerialKey(ProjectId, ProgramCode, SerialKey)
            End Using
        End Function

#End Region

    End Class

End Namespace

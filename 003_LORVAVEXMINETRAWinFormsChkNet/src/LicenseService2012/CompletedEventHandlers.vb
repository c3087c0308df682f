' The generated pieces of the LicenseService2012 web reference that were missing: the delegates of its Completed events and the enums its classes carry.
Namespace LicenseService2012

    Public Delegate Sub CanCreateNewProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CanCreateNewProjectCompletedEventArgs)
    Public Delegate Sub CreateDemoLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As CreateDemoLicenseCompletedEventArgs)
    Public Delegate Sub CreateProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateProjectCompletedEventArgs)
    Public Delegate Sub CreateTrainingProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateTrainingProjectCompletedEventArgs)
    Public Delegate Sub DeleteProjectCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteProjectCompletedEventArgs)
    Public Delegate Sub ExistsRFCCompletedEventHandler(ByVal sender As Object, ByVal e As ExistsRFCCompletedEventArgs)
    Public Delegate Sub GetDatabaseUseCompletedEventHandler(ByVal sender As Object, ByVal e As GetDatabaseUseCompletedEventArgs)
    Public Delegate Sub GetFoliosDescargadosCompletedEventHandler(ByVal sender As Object, ByVal e As GetFoliosDescargadosCompletedEventArgs)
    Public Delegate Sub GetFoliosLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetFoliosLicenseCompletedEventArgs)
    Public Delegate Sub GetLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicenseCompletedEventArgs)
    Public Delegate Sub GetLicenseOwnerCompletedEventHandler(ByVal sender As Object, ByVal e As GetLicenseOwnerCompletedEventArgs)
    Public Delegate Sub GetMinetraConnectionInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetMinetraConnectionInfoCompletedEventArgs)
    Public Delegate Sub GetObtenerUrlDescargaCompletedEventHandler(ByVal sender As Object, ByVal e As GetObtenerUrlDescargaCompletedEventArgs)
    Public Delegate Sub GetObtenerVersionCompletedEventHandler(ByVal sender As Object, ByVal e As GetObtenerVersionCompletedEventArgs)
    Public Delegate Sub GetProjectByCodeCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectByCodeCompletedEventArgs)
    Public Delegate Sub GetProjectCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectCompletedEventArgs)
    Public Delegate Sub GetProjectSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectSerialKeyCompletedEventArgs)
    Public Delegate Sub GetProjectsCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectsCompletedEventArgs)
    Public Delegate Sub GetSatelliteSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As GetSatelliteSerialKeyCompletedEventArgs)
    Public Delegate Sub GetTellMeProjectsCompletedEventHandler(ByVal sender As Object, ByVal e As GetTellMeProjectsCompletedEventArgs)
    Public Delegate Sub GetTrainingSatellitesCompletedEventHandler(ByVal sender As Object, ByVal e As GetTrainingSatellitesCompletedEventArgs)
    Public Delegate Sub GetVersionByLicenseAndProjectCompletedEventHandler(ByVal sender As Object, ByVal e As GetVersionByLicenseAndProjectCompletedEventArgs)
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    Public Delegate Sub ListasRFCCompletedEventHandler(ByVal sender As Object, ByVal e As ListasRFCCompletedEventArgs)
    Public Delegate Sub LoadBlacklistCompletedEventHandler(ByVal sender As Object, ByVal e As LoadBlacklistCompletedEventArgs)
    Public Delegate Sub LoadBlacklistIndividualCompletedEventHandler(ByVal sender As Object, ByVal e As LoadBlacklistIndividualCompletedEventArgs)
    Public Delegate Sub RecoverSecurityCodeCompletedEventHandler(ByVal sender As Object, ByVal e As RecoverSecurityCodeCompletedEventArgs)
    Public Delegate Sub RegisterSatelliteCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterSatelliteCompletedEventArgs)
    Public Delegate Sub RegisterSatelliteSerialKeyCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterSatelliteSerialKeyCompletedEventArgs)
    Public Delegate Sub RegisterTellMeCompletedEventHandler(ByVal sender As Object, ByVal e As RegisterTellMeCompletedEventArgs)
    Public Delegate Sub SatelliteSerialIsValidForRegisterCompletedEventHandler(ByVal sender As Object, ByVal e As SatelliteSerialIsValidForRegisterCompletedEventArgs)
    Public Delegate Sub SaveInfoCambioCFDI33CompletedEventHandler(ByVal sender As Object, ByVal e As SaveInfoCambioCFDI33CompletedEventArgs)
    Public Delegate Sub SaveSecurityInfoCompletedEventHandler(ByVal sender As Object, ByVal e As SaveSecurityInfoCompletedEventArgs)
    Public Delegate Sub SetFoliosLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As SetFoliosLicenseCompletedEventArgs)
    Public Delegate Sub UnregisterSatelliteCompletedEventHandler(ByVal sender As Object, ByVal e As UnregisterSatelliteCompletedEventArgs)
    Public Delegate Sub UpdateProjectVersionCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateProjectVersionCompletedEventArgs)
    Public Delegate Sub VerifyLicenseExpirationCompletedEventHandler(ByVal sender As Object, ByVal e As VerifyLicenseExpirationCompletedEventArgs)

    ' Enum values travel as member names; no caller reads them, so each holds one member.
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> Public Enum eStatus
        None
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> Public Enum eType
        None
    End Enum

    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")> Public Enum eClientType
        None
    End Enum

End Namespace

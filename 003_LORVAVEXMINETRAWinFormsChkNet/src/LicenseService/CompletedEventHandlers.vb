' The generated pieces of the LicenseService web reference that were missing: the delegates of its Completed events.
Namespace LicenseService

    Public Delegate Sub CreateProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateProjectCompletedEventArgs)
    Public Delegate Sub DeleteProjectCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteProjectCompletedEventArgs)
    Public Delegate Sub ExisteCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ExisteCFDICompletedEventArgs)
    Public Delegate Sub GetClientTableForLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetClientTableForLicenseCompletedEventArgs)
    Public Delegate Sub GetProjectAllInfoTableCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectAllInfoTableCompletedEventArgs)
    Public Delegate Sub GetProjectDatabaseUsesCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectDatabaseUsesCompletedEventArgs)
    Public Delegate Sub GetProjectTableForSerialCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectTableForSerialCompletedEventArgs)
    Public Delegate Sub GetSerialTableCompletedEventHandler(ByVal sender As Object, ByVal e As GetSerialTableCompletedEventArgs)
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    Public Delegate Sub ObtenCategoriasDeBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenCategoriasDeBibliotecasCompletedEventArgs)
    Public Delegate Sub ObtenLicenciasBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenLicenciasBibliotecasCompletedEventArgs)
    Public Delegate Sub ObtenProyectosBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenProyectosBibliotecasCompletedEventArgs)
    Public Delegate Sub PuedeTibrarCFDICompletedEventHandler(ByVal sender As Object, ByVal e As PuedeTibrarCFDICompletedEventArgs)
    Public Delegate Sub RecuperaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As RecuperaCFDICompletedEventArgs)
    Public Delegate Sub RegisterCFDICompletedEventHandler(ByVal sender As Object, ByVal e As RegisterCFDICompletedEventArgs)
    Public Delegate Sub TieneFoliosActivosCompletedEventHandler(ByVal sender As Object, ByVal e As TieneFoliosActivosCompletedEventArgs)
    Public Delegate Sub UpdateVerificationDataCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateVerificationDataCompletedEventArgs)

End Namespace

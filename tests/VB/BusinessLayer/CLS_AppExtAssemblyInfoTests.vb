Imports LORVAVEX.MINETRA.Chk_Net.BusinessLayer

Namespace BusinessLayer

    ''' <summary>002's satellite assemblies: the arguments installing and uninstalling refuse.</summary>
    Public Class CLS_AppExtAssemblyInfoTests

        <Fact>
        Public Sub InstallAndUninstallRefuseMissingArguments()
            Assert.Throws(Of ArgumentException)(Function() CLS_AppExtAssemblyInfo.InstallAssembly(CType(Nothing, LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99), "X", Nothing))
            Assert.Throws(Of ArgumentException)(Function() CLS_AppExtAssemblyInfo.UninstallAssembly(New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99(), Nothing))
        End Sub

    End Class

End Namespace

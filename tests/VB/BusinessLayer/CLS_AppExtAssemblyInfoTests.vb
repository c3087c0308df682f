Imports LORVAVEX.MINETRA.Chk_Net.BusinessLayer

Namespace BusinessLayer

    ''' <summary>002's satellite assemblies: the list it offers and the arguments it refuses.</summary>
    Public Class CLS_AppExtAssemblyInfoTests

        <Fact>
        Public Sub AssembliesTableHasTheEightColumns()
            Dim Table As DataTable = CLS_AppExtAssemblyInfo.GetAssemblies()

            Assert.Equal(8, Table.Columns.Count)
        End Sub

        <Fact>
        Public Sub InstallAndUninstallRefuseMissingArguments()
            Assert.Throws(Of ArgumentException)(Function() CLS_AppExtAssemblyInfo.InstallAssembly(CType(Nothing, LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99), "X", Nothing))
            Assert.Throws(Of ArgumentException)(Function() CLS_AppExtAssemblyInfo.UninstallAssembly(New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99(), Nothing))
        End Sub

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports BL = LORVAVEX.MINETRA.Chk_Net.BusinessLayer

Namespace BusinessLayer

    ''' <summary>002's CLS_Project jobs, on the paths that stop before any database server.</summary>
    Public Class CLS_ProjectTests

        Private Shared Function ProjectWithoutServer() As CLS_ProjectInfo
            Return New CLS_ProjectInfo With {.Id = 5, .ConfigurationName = "Sin servidor",
                .PasswordDatabase = "Pass", .EstuderDatabase = "Estuder", .EbookDatabase = "Book"}
        End Function

        <Fact>
        Public Sub ImportLibraryOfAnInvalidProjectCreatesNothing()
            Dim Bal As New BL.CLS_Project()

            Assert.False(Bal.ImportLibrary(ProjectWithoutServer(), False))

            Assert.Equal(3, Bal.ImportLibraryProgressTable.Rows.Count)
            For Each Row As DataRow In Bal.ImportLibraryProgressTable.Rows
                Assert.Equal("", If(TryCast(Row("StepMessage"), String), ""))
            Next
        End Sub

        <Fact>
        Public Sub CreateProjectRefusesAnInvalidConfiguration()
            Dim Bal As New BL.CLS_Project()

            Dim ex = Assert.Throws(Of Exception)(Function() Bal.CreateProject(New CLS_LicenseInfo(), ProjectWithoutServer(), True, True, True, Nothing, False))

            Assert.Equal("Error al crear el proyecto La configuración del proyecto no es válida", ex.Message)
            Assert.Equal(15, Bal.ProgressRow.Maximum)
        End Sub

        <Fact>
        Public Sub CopyProjectNeedsASource()
            Dim ex = Assert.Throws(Of Exception)(Function() New BL.CLS_Project().CopyProject(New CLS_LicenseInfo(), Nothing, ProjectWithoutServer(), Nothing, False))

            Assert.Equal("Error al copiar el proyecto Debe indicar un proyecto origen", ex.Message)
        End Sub

        <Fact>
        Public Sub VerifyProjectDatabasesNeedsARegisteredProject()
            Dim Project As CLS_ProjectInfo = ProjectWithoutServer()
            Project.Id = 0

            Dim ex = Assert.Throws(Of Exception)(Function() New BL.CLS_Project().VerifyProjectDatabases(Project))

            Assert.Equal("No es un objeto de proyecto válido", ex.Message)
        End Sub

        <Fact>
        Public Sub VerifyProjectDatabasesStopsAtUnreachableDatabases()
            Dim Bal As New BL.CLS_Project()
            Dim Config As New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99()

            Dim ex = Assert.Throws(Of Exception)(Function() Bal.VerifyProjectDatabases(Config))

            Assert.Equal("No se puede conectar a las bases de datos configuradas", ex.Message)
            Assert.Equal(2, Bal.Step)
        End Sub

    End Class

End Namespace

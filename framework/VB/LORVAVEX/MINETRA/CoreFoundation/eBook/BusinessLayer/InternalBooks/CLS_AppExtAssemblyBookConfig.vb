Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Los ensamblados de extensión (satélites) instalados en el proyecto (ebk_AppExtAssembly).</summary>
    Public Class CLS_AppExtAssemblyBookConfig

        Public Property ConnectionString As String

        ''' <summary>Los nombres de los ensamblados instalados en el proyecto de Config (su base de libros).</summary>
        Public Shared Function GetInstalledAssemblies(ByVal Config As LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99) As List(Of String)
            Dim conn As String = If(Config Is Nothing, Nothing, Config.SystemConnectionString)
            CLS_BookSchema.Verify(New CLS_MAESTRA() With {.ConnectionString = conn}.ConnectionString)
            Dim names As New List(Of String)
            For Each r As DataRow In CLS_BookSql.ExecuteDatatable("SELECT AssemblyName FROM [ebk_AppExtAssembly] ORDER BY Id",
                                                                   New CLS_MAESTRA() With {.ConnectionString = conn}.ConnectionString).Rows
                names.Add(CStr(r("AssemblyName")))
            Next
            Return names
        End Function

        ''' <summary>Registra el ensamblado como instalado (si no lo estaba).</summary>
        Public Sub SaveAssemblyInformation(ByVal AssemblyName As String)
            CLS_BookSql.ExecuteNonQuery("IF NOT EXISTS (SELECT 1 FROM [ebk_AppExtAssembly] WHERE AssemblyName = @name) INSERT INTO [ebk_AppExtAssembly] (AssemblyName) VALUES (@name)",
                                        New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString, New SqlParameter("@name", AssemblyName))
        End Sub

        ''' <summary>Quita el registro del ensamblado instalado.</summary>
        Public Function DeleteAssemblyInformation(ByVal AssemblyName As String) As Integer
            Return CLS_BookSql.ExecuteNonQuery("DELETE FROM [ebk_AppExtAssembly] WHERE AssemblyName = @name",
                                               New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString, New SqlParameter("@name", If(CObj(AssemblyName), DBNull.Value)))
        End Function

    End Class

End Namespace

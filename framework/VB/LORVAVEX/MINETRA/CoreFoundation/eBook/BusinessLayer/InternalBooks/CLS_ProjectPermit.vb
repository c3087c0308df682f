Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Los proyectos a los que tiene acceso cada usuario (ebk_ProjectPermit).</summary>
    Public Class CLS_ProjectPermit

        Public Property ConnectionString As String

        Public Function UserHasPermitionToProject(ByVal User As String, ByVal ProjectId As Integer) As Boolean
            Return Convert.ToInt32(CLS_BookSql.ExecuteScalar("SELECT COUNT(*) FROM [ebk_ProjectPermit] WHERE Usuario = @user AND ProjectId = @id",
                                                             New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString,
                                                             New SqlParameter("@user", If(CObj(User), DBNull.Value)), New SqlParameter("@id", ProjectId))) > 0
        End Function

        ''' <summary>Los proyectos (ProjectId) a los que tiene acceso el usuario.</summary>
        Public Function GetProjectPermitions(ByVal User As String) As DataTable
            Return CLS_BookSql.ExecuteDatatable("SELECT ProjectId FROM [ebk_ProjectPermit] WHERE Usuario = @user",
                                                New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString,
                                                New SqlParameter("@user", If(CObj(User), DBNull.Value)))
        End Function

    End Class

End Namespace

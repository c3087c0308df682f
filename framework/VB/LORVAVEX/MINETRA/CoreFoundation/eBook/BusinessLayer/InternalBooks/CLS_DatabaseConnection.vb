Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Arma cadenas de conexión a SQL Server.</summary>
    Public Class CLS_DatabaseConnection

        Public Function GetConnectionString(ByVal Info As CLS_DatabaseConnectionInfo) As String
            Dim b As New SqlConnectionStringBuilder() With {.DataSource = Info.Server, .InitialCatalog = Info.Database}
            If String.IsNullOrEmpty(Info.UserName) Then
                b.IntegratedSecurity = True
            Else
                b.UserID = Info.UserName
                b.Password = Info.Password
            End If
            Return b.ConnectionString
        End Function

    End Class

End Namespace

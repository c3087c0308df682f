Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' Keeps in the company's DbMinetra database ([GLOBAL].CONFIG_CORP) the licence as the licence
    ''' server gave it, so the company's programs know it without asking the server.
    ''' </summary>
    Public Class CLS_LocalLicense

        Public Function SaveDbMinetraLocal(ByVal LicenseInfo As CLS_LicenseInfo) As Boolean
            If LicenseInfo Is Nothing OrElse String.IsNullOrEmpty(LicenseInfo.SerialKey) Then
                Throw New Exception("No existe el objeto de licencia a guardar.")
            End If
            Dim ConnectionString As String = [GLOBAL].CONFIG_CORP.DbMinetraConnectionString
            ExecuteNonQuery(ConnectionString, CLS_ProjectSchema.MinetraSchema)
            ExecuteNonQuery(ConnectionString,
"DELETE FROM dbo.Licenses WHERE SerialKey = @SerialKey;
INSERT INTO dbo.Licenses (SerialKey, LicenseId, ClientId, LicenseKey, Email, MaximumProjects, MaximumUsers, ExpirationDate)
VALUES (@SerialKey, @LicenseId, @ClientId, @LicenseKey, @Email, @MaximumProjects, @MaximumUsers, @ExpirationDate);",
                "@SerialKey", LicenseInfo.SerialKey, "@LicenseId", LicenseInfo.Id, "@ClientId", LicenseInfo.ClientId,
                "@LicenseKey", LicenseInfo.LicenseKey, "@Email", LicenseInfo.Email,
                "@MaximumProjects", LicenseInfo.MaximumProjects, "@MaximumUsers", LicenseInfo.MaximumUsers,
                "@ExpirationDate", If(LicenseInfo.ExpirationDate = Date.MinValue, CObj(Nothing), LicenseInfo.ExpirationDate))
            Return True
        End Function

    End Class

End Namespace

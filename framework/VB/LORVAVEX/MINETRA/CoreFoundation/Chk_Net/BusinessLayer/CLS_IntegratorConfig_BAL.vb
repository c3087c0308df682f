Imports LORVAVEX.PROCNASA

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The integrators (programs that feed the project's books) and whether each may write to the
    ''' project in use ([GLOBAL].CONFIG). Kept in the eBook database.
    ''' </summary>
    Public Class CLS_IntegratorConfig_BAL

        ''' <summary>Lays the permits table when the project lacks it; no integrator is permitted until set.</summary>
        Public Sub VerifyIntegratorPermits()
            ExecuteNonQuery([GLOBAL].CONFIG.SystemConnectionString,
"IF OBJECT_ID(N'dbo.IntegratorPermits', N'U') IS NULL
    CREATE TABLE dbo.IntegratorPermits (Integrator NVARCHAR(100) NOT NULL PRIMARY KEY, Permitted BIT NOT NULL DEFAULT 0);")
        End Sub

    End Class

End Namespace

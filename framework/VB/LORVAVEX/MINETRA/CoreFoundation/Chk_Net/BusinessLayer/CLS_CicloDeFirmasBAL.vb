Imports LORVAVEX.PROCNASA

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The signature cycle (ciclo de firmas) of the project in use ([GLOBAL].CONFIG): whether a
    ''' document may go on without every signature (permisivo). Kept in the eBook database.
    ''' </summary>
    Public Class CLS_CicloDeFirmasBAL

        ''' <summary>Lays the setting when the project lacks it, not permissive.</summary>
        Public Sub VerificaPermisivoCicloFirmas()
            ExecuteNonQuery([GLOBAL].CONFIG.SystemConnectionString,
"IF OBJECT_ID(N'dbo.CicloFirmasConfiguracion', N'U') IS NULL
    CREATE TABLE dbo.CicloFirmasConfiguracion (Id INT NOT NULL PRIMARY KEY DEFAULT 1, Permisivo BIT NOT NULL DEFAULT 0);
IF NOT EXISTS (SELECT 1 FROM dbo.CicloFirmasConfiguracion)
    INSERT INTO dbo.CicloFirmasConfiguracion (Id, Permisivo) VALUES (1, 0);")
        End Sub

    End Class

End Namespace

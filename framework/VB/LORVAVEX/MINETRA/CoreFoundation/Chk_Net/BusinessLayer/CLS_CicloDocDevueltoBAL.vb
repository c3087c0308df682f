Imports LORVAVEX.PROCNASA

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The returned-document cycle (ciclo de documento devuelto) of the project in use
    ''' ([GLOBAL].CONFIG): the triggers that send a document back, kept in the eBook database.
    ''' </summary>
    Public Class CLS_CicloDocDevueltoBAL

        Private Shared ReadOnly Fields As String() = {"IdTrigger", "Nombre", "DiasLimite", "Activo"}

        ''' <summary>Lays the triggers table and its default trigger when the project lacks them.</summary>
        Public Sub VerifyDefaultTrigger()
            ExecuteNonQuery([GLOBAL].CONFIG.SystemConnectionString,
"IF OBJECT_ID(N'dbo.CicloDocDevuelto', N'U') IS NULL
    CREATE TABLE dbo.CicloDocDevuelto (IdTrigger INT NOT NULL PRIMARY KEY, Nombre NVARCHAR(100) NOT NULL, DiasLimite INT NOT NULL DEFAULT 0, Activo BIT NOT NULL DEFAULT 1);
IF NOT EXISTS (SELECT 1 FROM dbo.CicloDocDevuelto WHERE IdTrigger = 0)
    INSERT INTO dbo.CicloDocDevuelto (IdTrigger, Nombre) VALUES (0, @Nombre);",
                "@Nombre", "Predeterminado")
        End Sub

        ''' <summary>Drops the fields of the triggers table that are not part of its layout.</summary>
        Public Sub DeleteFieldsIfExists()
            Dim ConnectionString As String = [GLOBAL].CONFIG.SystemConnectionString
            Dim Existing As DataTable = ExecuteDataTable(ConnectionString,
                "SELECT name FROM sys.columns WHERE object_id = OBJECT_ID(N'dbo.CicloDocDevuelto', N'U')")
            For Each Row As DataRow In Existing.Rows
                Dim Field As String = CStr(Row("name"))
                If Not Fields.Contains(Field, StringComparer.OrdinalIgnoreCase) Then
                    ExecuteNonQuery(ConnectionString,
                        "DECLARE @Sql NVARCHAR(MAX) = N'ALTER TABLE dbo.CicloDocDevuelto DROP COLUMN ' + QUOTENAME(@Field); EXEC (@Sql);",
                        "@Field", Field)
                End If
            Next
        End Sub

    End Class

End Namespace

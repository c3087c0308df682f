Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' Copies and restores databases through backup files (T-SQL over System.Data.SqlClient). A
    ''' backup file name without folder lives in the server's default backup folder; a restored
    ''' database keeps its files beside those the backup names, under the new database's name.
    ''' </summary>
    Public Class CLS_SMO

        ''' <summary>
        ''' Backs the source up and restores it under the target name. Both servers must reach the
        ''' backup file (the same server, or a shared folder).
        ''' </summary>
        Public Function CopyDatabase(ByVal Source As CLS_SQLConnectionInfo, ByVal Target As CLS_SQLConnectionInfo) As Boolean
            Dim BackupFile As String = String.Format("{0}_{1}.bak", Source.Database, Now.ToString("yyyyMMdd_HHmmss"))

            ExecuteNonQuery(Source.GetConnectionString("master"),
                            "BACKUP DATABASE @Database TO DISK = @File WITH INIT, COPY_ONLY;",
                            "@Database", Source.Database, "@File", BackupFile)

            Return RestoreDatabase(Target, BackupFile)
        End Function

        ''' <summary>Restores the backup file as the target database.</summary>
        Public Function RestoreDatabase(ByVal Target As CLS_SQLConnectionInfo, ByVal BackupFile As String) As Boolean
            Dim TargetMaster As String = Target.GetConnectionString("master")
            Dim Files As DataTable = ExecuteDataTable(TargetMaster, "RESTORE FILELISTONLY FROM DISK = @File;", "@File", BackupFile)

            Dim Sql As New Text.StringBuilder("RESTORE DATABASE @Database FROM DISK = @File WITH RECOVERY")
            Dim Parameters As New List(Of Object) From {"@Database", Target.Database, "@File", BackupFile}
            For i As Integer = 0 To Files.Rows.Count - 1
                Dim Physical As String = CStr(Files.Rows(i)("PhysicalName"))
                Dim Folder As String = Physical.Substring(0, Physical.LastIndexOf("\"c) + 1)
                Sql.AppendFormat(", MOVE @Logical{0} TO @Physical{0}", i)
                Parameters.AddRange({"@Logical" & i, Files.Rows(i)("LogicalName"),
                                     "@Physical" & i, String.Format("{0}{1}_{2}{3}", Folder, Target.Database, i, IO.Path.GetExtension(Physical))})
            Next
            ExecuteNonQuery(TargetMaster, Sql.ToString(), Parameters.ToArray())
            Return True
        End Function

    End Class

End Namespace

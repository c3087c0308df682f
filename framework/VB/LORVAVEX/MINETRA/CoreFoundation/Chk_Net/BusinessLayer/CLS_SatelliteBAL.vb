Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The satellites installed in the project in use ([GLOBAL].CONFIG), kept in its eBook
    ''' database with their version and serial key.
    ''' </summary>
    Public Class CLS_SatelliteBAL

        Private ReadOnly Property ConnectionString As String
            Get
                Return [GLOBAL].CONFIG.SystemConnectionString
            End Get
        End Property

        Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
            Return (From Row As DataRow In ExecuteDataTable(ConnectionString, "SELECT * FROM dbo.Satellite ORDER BY ProgramCode").Rows
                    Select GetEntityObject(Row)).ToList()
        End Function

        ''' <summary>The satellite with that name; Nothing when it is not installed.</summary>
        Public Function GetSatellite(ByVal ProgramCode As String) As CLS_SatelliteInfo
            Dim Table As DataTable = ExecuteDataTable(ConnectionString, "SELECT * FROM dbo.Satellite WHERE ProgramCode = @ProgramCode", "@ProgramCode", ProgramCode)
            If Table.Rows.Count = 0 Then Return Nothing
            Return GetEntityObject(Table.Rows(0))
        End Function

        ''' <summary>Records the satellite as installed in that version (a new one or an update).</summary>
        Public Function RegisterSatellite(ByVal ProgramCode As String, ByVal Version As String) As Boolean
            ExecuteNonQuery(ConnectionString,
"IF EXISTS (SELECT 1 FROM dbo.Satellite WHERE ProgramCode = @ProgramCode)
    UPDATE dbo.Satellite SET Version = @Version WHERE ProgramCode = @ProgramCode
ELSE
    INSERT INTO dbo.Satellite (ProgramCode, Version) VALUES (@ProgramCode, @Version);",
                "@ProgramCode", ProgramCode, "@Version", Version)
            Return True
        End Function

        ''' <summary>Keeps the serial key the licence server accepted for the satellite.</summary>
        Public Function RegisterSatelliteSerialKey(ByVal ProgramCode As String, ByVal SerialKey As String) As Boolean
            ExecuteNonQuery(ConnectionString,
"IF EXISTS (SELECT 1 FROM dbo.Satellite WHERE ProgramCode = @ProgramCode)
    UPDATE dbo.Satellite SET SerialKey = @SerialKey WHERE ProgramCode = @ProgramCode
ELSE
    INSERT INTO dbo.Satellite (ProgramCode, SerialKey) VALUES (@ProgramCode, @SerialKey);",
                "@ProgramCode", ProgramCode, "@SerialKey", SerialKey)
            Return True
        End Function

        Public Function UnregisterSatellite(ByVal ProgramCode As String) As Boolean
            Return ExecuteNonQuery(ConnectionString, "DELETE FROM dbo.Satellite WHERE ProgramCode = @ProgramCode", "@ProgramCode", ProgramCode) > 0
        End Function

        Private Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_SatelliteInfo
            Return New CLS_SatelliteInfo With {
                .ProgramCode = CStr(Row("ProgramCode")),
                .Version = If(IsDBNull(Row("Version")), String.Empty, CStr(Row("Version"))),
                .SerialKey = If(IsDBNull(Row("SerialKey")), String.Empty, CStr(Row("SerialKey"))),
                .CreationDate = CDate(Row("CreationDate")),
                .ExpirationDate = If(IsDBNull(Row("ExpirationDate")), Date.MinValue, CDate(Row("ExpirationDate")))}
        End Function

    End Class

End Namespace

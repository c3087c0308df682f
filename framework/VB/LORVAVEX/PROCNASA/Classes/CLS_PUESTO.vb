Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>A job title (puesto) users hold, kept in the table BOTS.PUESTOS (see UsersSchema).</summary>
    Public Class CLS_PUESTO

        Public Property IdPuesto As Integer
        Public Property NombrePuesto As String = String.Empty
        Public Property Active As Boolean = True

        ''' <summary>All puestos of the database.</summary>
        Public Shared Function GetAllPuestos(ByVal ConnectionString As String) As DataTable
            Return SqlHelper.RunQuery("SELECT IdPuesto, NombrePuesto, Active FROM BOTS.PUESTOS", Nothing, ConnectionString)
        End Function

        ''' <summary>A puesto from a row of GetAllPuestos.</summary>
        Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_PUESTO
            Return New CLS_PUESTO() With {
                .IdPuesto = CInt(CLS_USUARIO.Value(Row, "IdPuesto", 0)),
                .NombrePuesto = CStr(CLS_USUARIO.Value(Row, "NombrePuesto", String.Empty)),
                .Active = CBool(CLS_USUARIO.Value(Row, "Active", True))}
        End Function

        ''' <summary>Copies this puesto to the corporate database for the licence; returns its id there.</summary>
        Public Function SaveInDbMinetra(ByVal LicenseSerial As String) As Integer
            Return CInt(SqlHelper.RunScalar(
                "INSERT INTO BOTS.PUESTOS (NombrePuesto, Active, LicenseSerial) VALUES (@NombrePuesto, @Active, @LicenseSerial); SELECT CAST(SCOPE_IDENTITY() AS INT);",
                [GLOBAL].CONFIG_CORP.DbMinetraConnectionString,
                New Hashtable From {{"@NombrePuesto", NombrePuesto}, {"@Active", Active}, {"@LicenseSerial", LicenseSerial}}, Nothing))
        End Function

    End Class

End Namespace

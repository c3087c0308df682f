Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>A group of users, kept in the table BOTS.GRUPOS (see UsersSchema).</summary>
    Public Class CLS_GROUP

        Public Property IdGroup As Integer
        Public Property NombreGrupo As String = String.Empty
        Public Property NumeroUsuarios As Integer

        ''' <summary>All groups of the database, each with the number of its users.</summary>
        Public Shared Function GetAllGroups(ByVal ConnectionString As String) As DataTable
            Return SqlHelper.RunQuery("SELECT G.IdGroup, G.NombreGrupo, (SELECT COUNT(*) FROM BOTS.USUARIOS U WHERE U.IDGRUPO = G.IdGroup) AS NumeroUsuarios FROM BOTS.GRUPOS G",
                                      Nothing, ConnectionString)
        End Function

        ''' <summary>The additional data of each user (documents, signature, key): CLS_RelationUserAdd rows, with the user's id also as IdMinetra.</summary>
        Public Shared Function GetAllRelations(ByVal ConnectionString As String) As DataTable
            Return SqlHelper.RunQuery("SELECT A.IdUsuario, A.IdUsuario AS IdMinetra, U.INICIALES AS Iniciales, A.Documento, A.Firma, A.Clave FROM BOTS.USUARIOS_ADD A INNER JOIN BOTS.USUARIOS U ON U.ID = A.IdUsuario",
                                      Nothing, ConnectionString)
        End Function

        ''' <summary>A group from a row of GetAllGroups.</summary>
        Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_GROUP
            Return New CLS_GROUP() With {
                .IdGroup = CInt(CLS_USUARIO.Value(Row, "IdGroup", 0)),
                .NombreGrupo = CStr(CLS_USUARIO.Value(Row, "NombreGrupo", String.Empty)),
                .NumeroUsuarios = CInt(CLS_USUARIO.Value(Row, "NumeroUsuarios", 0))}
        End Function

        ''' <summary>Copies this group to the corporate database for the project and licence; returns its id there.</summary>
        Public Function SaveInDbMinetra(ByVal ProjectId As Integer, ByVal LicenseSerial As String) As Integer
            Return CInt(SqlHelper.RunScalar(
                "INSERT INTO BOTS.GRUPOS (NombreGrupo, ProjectId, LicenseSerial) VALUES (@NombreGrupo, @ProjectId, @LicenseSerial); SELECT CAST(SCOPE_IDENTITY() AS INT);",
                [GLOBAL].CONFIG_CORP.DbMinetraConnectionString,
                New Hashtable From {{"@NombreGrupo", NombreGrupo}, {"@ProjectId", ProjectId}, {"@LicenseSerial", LicenseSerial}}, Nothing))
        End Function

    End Class

End Namespace

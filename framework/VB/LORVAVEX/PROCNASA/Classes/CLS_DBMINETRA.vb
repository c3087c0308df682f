Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>The records of the corporate database (DbMinetra) that tie a project's data to its copy there.</summary>
    Public NotInheritable Class CLS_DBMINETRA

        Private Sub New()
        End Sub

        ''' <summary>Records that a project's user (and group) was imported as the given DbMinetra user.</summary>
        Public Shared Sub SaveRelationImport(ByVal Iniciales As String, ByVal IdUsuario As Integer, ByVal IdGroup As Integer,
                                             ByVal IdUsuarioDbMinetra As Integer, ByVal ProjectId As Integer, ByVal LicenseSerial As String)
            SqlHelper.RunNonQuery(
                "INSERT INTO BOTS.RELACION_IMPORT (Iniciales, IdUsuario, IdGroup, IdUsuarioDbMinetra, ProjectId, LicenseSerial) " &
                "VALUES (@Iniciales, @IdUsuario, @IdGroup, @IdUsuarioDbMinetra, @ProjectId, @LicenseSerial)",
                [GLOBAL].CONFIG_CORP.DbMinetraConnectionString,
                New Hashtable From {{"@Iniciales", Iniciales}, {"@IdUsuario", IdUsuario}, {"@IdGroup", IdGroup},
                                    {"@IdUsuarioDbMinetra", IdUsuarioDbMinetra}, {"@ProjectId", ProjectId}, {"@LicenseSerial", LicenseSerial}}, Nothing)
        End Sub

    End Class

    ''' <summary>The additional data of a user (row of CLS_GROUP.GetAllRelations).</summary>
    Public Class CLS_RelationUserAdd
        Public Property IdUsuario As Integer
        Public Property Documento As String
        Public Property Firma As String
        Public Property Clave As String
    End Class

End Namespace

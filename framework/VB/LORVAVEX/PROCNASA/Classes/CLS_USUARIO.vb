Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>
    ''' A user of a project, kept in the table BOTS.USUARIOS of the project's Pass database (see
    ''' UsersSchema); the same table in the corporate database (DbMinetra) carries the licence serial.
    ''' </summary>
    Public Class CLS_USUARIO

        ''' <summary>The login of the administrator every project is created with.</summary>
        Public Const ADM_ As String = "admin"

#Region "Propiedades"
        Public Property ID As Integer
        Public Property Login As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property Iniciales As String = String.Empty
        Public Property Nombre As String = String.Empty
        Public Property Email As String = String.Empty
        Public Property GroupId As Integer
        Public Property Puesto As Integer
        Public Property Active As Boolean = True
#End Region

#Region "Consultas"
        Private Const SELECT_USUARIOS As String =
            "SELECT U.ID, U.LOGIN AS Login, U.[CONTRASEÑA] AS Password, U.INICIALES AS Iniciales, U.NOMBRE AS Nombre, U.EMAIL AS Email, " &
            "U.IDGRUPO AS GroupId, G.NombreGrupo, U.IDPUESTO AS Puesto, P.NombrePuesto, U.ACTIVO AS Active " &
            "FROM BOTS.USUARIOS U LEFT JOIN BOTS.GRUPOS G ON G.IdGroup = U.IDGRUPO LEFT JOIN BOTS.PUESTOS P ON P.IdPuesto = U.IDPUESTO"

        ''' <summary>The user with this login in the Pass database of the project in use, or Nothing.</summary>
        Public Shared Function GetUsuaurioByLogin_(ByVal Login As String) As CLS_USUARIO
            Dim oTable As DataTable = SqlHelper.RunQuery(SELECT_USUARIOS & " WHERE U.LOGIN = @Login",
                                                         New Hashtable From {{"@Login", Login}}, [GLOBAL].CONFIG.PassConnectionString)
            Return If(oTable.Rows.Count > 0, GetEntityObject(oTable.Rows(0)), Nothing)
        End Function

        ''' <summary>The first user (lowest ID) of the project in use, or Nothing.</summary>
        Public Shared Function GetFirstUser() As CLS_USUARIO
            Dim oTable As DataTable = SqlHelper.RunQuery(SELECT_USUARIOS & " WHERE U.ID = (SELECT MIN(ID) FROM BOTS.USUARIOS)",
                                                         Nothing, [GLOBAL].CONFIG.PassConnectionString)
            Return If(oTable.Rows.Count > 0, GetEntityObject(oTable.Rows(0)), Nothing)
        End Function

        ''' <summary>All users of a project's Pass database, with the names of their group and puesto and their id also as IdMinetra.</summary>
        Public Shared Function GetAllUsuario_(ByVal ConnectionString As String) As DataTable
            Return SqlHelper.RunQuery(SELECT_USUARIOS.Replace("SELECT U.ID,", "SELECT U.ID, U.ID AS IdMinetra,"), Nothing, ConnectionString)
        End Function

        ''' <summary>All users of the corporate database (DbMinetra), with their id there as IdMinetra.</summary>
        Public Shared Function GetAllUsuarioDbMinetra(ByVal ConnectionString As String) As DataTable
            Return SqlHelper.RunQuery(SELECT_USUARIOS.Replace("SELECT U.ID,", "SELECT U.ID, U.ID AS IdMinetra, U.LicenseSerial,"), Nothing, ConnectionString)
        End Function

        ''' <summary>A user from a row of GetAllUsuario_.</summary>
        Public Shared Function GetEntityObject(ByVal Row As DataRow) As CLS_USUARIO
            Dim oUser As New CLS_USUARIO()
            With oUser
                .ID = CInt(Value(Row, "ID", 0))
                .Login = CStr(Value(Row, "Login", String.Empty))
                .Password = CLS_Encryption.Decrypt(CStr(Value(Row, "Password", String.Empty)))
                .Iniciales = CStr(Value(Row, "Iniciales", String.Empty))
                .Nombre = CStr(Value(Row, "Nombre", String.Empty))
                .Email = CStr(Value(Row, "Email", String.Empty))
                .GroupId = CInt(Value(Row, "GroupId", 0))
                .Puesto = CInt(Value(Row, "Puesto", 0))
                .Active = CBool(Value(Row, "Active", True))
            End With
            Return oUser
        End Function

        Friend Shared Function Value(ByVal Row As DataRow, ByVal Column As String, ByVal DefaultValue As Object) As Object
            If Not Row.Table.Columns.Contains(Column) OrElse IsDBNull(Row(Column)) Then Return DefaultValue
            Return Row(Column)
        End Function
#End Region

#Region "DbMinetra"
        ''' <summary>
        ''' Copies this user, with the additional data of its relation row (Documento, Firma, Clave),
        ''' to the corporate database under the licence; returns its id there.
        ''' </summary>
        Public Function ImportToDbMinetra(ByVal RelationRow As DataRow, ByVal LicenseSerial As String) As Integer
            Dim oParams As New Hashtable From {
                {"@Login", Login}, {"@Password", Funciones.Codifica_(Password)}, {"@Iniciales", Iniciales}, {"@Nombre", Nombre},
                {"@Email", Email}, {"@GroupId", GroupId}, {"@Puesto", Puesto}, {"@Active", Active},
                {"@LicenseSerial", LicenseSerial},
                {"@Documento", Value(RelationRow, "Documento", DBNull.Value)},
                {"@Firma", Value(RelationRow, "Firma", DBNull.Value)},
                {"@Clave", Value(RelationRow, "Clave", DBNull.Value)}}
            Return CInt(SqlHelper.RunScalar(
                "INSERT INTO BOTS.USUARIOS (LOGIN, [CONTRASEÑA], INICIALES, NOMBRE, EMAIL, IDGRUPO, IDPUESTO, ACTIVO, LicenseSerial) " &
                "VALUES (@Login, @Password, @Iniciales, @Nombre, @Email, @GroupId, @Puesto, @Active, @LicenseSerial); " &
                "DECLARE @Id INT = SCOPE_IDENTITY(); " &
                "INSERT INTO BOTS.USUARIOS_ADD (IdUsuario, Documento, Firma, Clave) VALUES (@Id, @Documento, @Firma, @Clave); " &
                "SELECT @Id;", [GLOBAL].CONFIG_CORP.DbMinetraConnectionString, oParams, Nothing))
        End Function
#End Region

    End Class

End Namespace

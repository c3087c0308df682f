Imports System.IO
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>
    ''' The connection configuration of one project: the server and credentials, the three databases
    ''' (eBook = System, Estuder, Pass), the project and licence keys. It is kept in an XML file
    ''' (ConfigFileName, in the folder given or the program's folder) with every value encrypted.
    ''' </summary>
    Public Class CLS_Config99

#Region "Constantes"
        Public Const DEFAULT_FILE_NAME As String = "config99.ini"
        Private Const DATASET_NAME As String = "CONFIG99"
        Private Const TABLE_NAME As String = "Config"
        Private Shared ReadOnly FIELDS As String() = {
            "Server", "Username", "Password", "DbSystem", "DbEstuder", "DbPass",
            "SystemConnectionString", "EstuderConnectionString", "PassConnectionString",
            "ProjectCode", "ProjectName", "LicenseSerial", "LicenseCode", "LicenseObjectId"}
#End Region

#Region "Variables"
        Private m_Schema As DataSet
        Private m_SystemConnectionString As String
        Private m_EstuderConnectionString As String
        Private m_PassConnectionString As String
#End Region

#Region "Constructores"
        Public Sub New()
            Me.New(DEFAULT_FILE_NAME)
        End Sub

        Public Sub New(ByVal ConfigFileName As String)
            Me.New(ConfigFileName, AppDomain.CurrentDomain.BaseDirectory)
        End Sub

        Public Sub New(ByVal ConfigFileName As String, ByVal Path As String)
            Me.ConfigFileName = If(String.IsNullOrEmpty(ConfigFileName), DEFAULT_FILE_NAME, ConfigFileName)
            Me.Path = If(String.IsNullOrEmpty(Path), AppDomain.CurrentDomain.BaseDirectory, Path)
        End Sub
#End Region

#Region "Propiedades"
        Public Property ConfigFileName As String
        Public Property Path As String
        Public Property Server As String = String.Empty
        Public Property Username As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property DbSystem As String = String.Empty
        Public Property DbEstuder As String = String.Empty
        Public Property DbPass As String = String.Empty
        Public Property ProjectCode As String = String.Empty
        Public Property ProjectName As String = String.Empty
        Public Property LicenseSerial As String = String.Empty
        Public Property LicenseCode As String = String.Empty
        Public Property LicenseObjectId As String = String.Empty

        ' Connection strings the satellites keep by their own names.
        Public CONN_STRING_SIST As String
        Public CONN_STRING_PASS As String
        Public CONN_STRING_BOOK As String
        Public CLAVE_SISTEMA As String

        ''' <summary>The full name of the configuration file.</summary>
        Public ReadOnly Property FileName As String
            Get
                Return IO.Path.Combine(Me.Path, Me.ConfigFileName)
            End Get
        End Property

        ''' <summary>The eBook (System) database; built from Server, Username, Password and DbSystem unless set.</summary>
        Public Property SystemConnectionString As String
            Get
                Return If(String.IsNullOrEmpty(m_SystemConnectionString), BuildConnectionString(DbSystem), m_SystemConnectionString)
            End Get
            Set(value As String)
                m_SystemConnectionString = value
            End Set
        End Property

        ''' <summary>The Estuder database; built from Server, Username, Password and DbEstuder unless set.</summary>
        Public Property EstuderConnectionString As String
            Get
                Return If(String.IsNullOrEmpty(m_EstuderConnectionString), BuildConnectionString(DbEstuder), m_EstuderConnectionString)
            End Get
            Set(value As String)
                m_EstuderConnectionString = value
            End Set
        End Property

        ''' <summary>The Pass (users) database; built from Server, Username, Password and DbPass unless set.</summary>
        Public Property PassConnectionString As String
            Get
                Return If(String.IsNullOrEmpty(m_PassConnectionString), BuildConnectionString(DbPass), m_PassConnectionString)
            End Get
            Set(value As String)
                m_PassConnectionString = value
            End Set
        End Property
#End Region

#Region "Métodos"
        Private Function BuildConnectionString(ByVal Database As String) As String
            If String.IsNullOrEmpty(Server) OrElse String.IsNullOrEmpty(Database) Then Return String.Empty
            Return SqlHelper.BuildSQLConnectionString(Server, Username, Password, Database)
        End Function

        ''' <summary>Builds the in-memory layout of the configuration file: one table, one row, one column per value.</summary>
        Public Sub LoadXMLSchema()
            m_Schema = New DataSet(DATASET_NAME)
            Dim oTable As DataTable = m_Schema.Tables.Add(TABLE_NAME)
            For Each sField As String In FIELDS
                oTable.Columns.Add(sField, GetType(String))
            Next
        End Sub

        ''' <summary>Writes the values to the configuration file, each one encrypted.</summary>
        Public Sub Save()
            If m_Schema Is Nothing Then LoadXMLSchema()
            Dim oTable As DataTable = m_Schema.Tables(TABLE_NAME)
            oTable.Rows.Clear()
            Dim oRow As DataRow = oTable.NewRow()
            For Each sField As String In FIELDS
                oRow(sField) = CLS_Encryption.Encrypt(GetValue(sField))
            Next
            oTable.Rows.Add(oRow)
            Directory.CreateDirectory(Me.Path)
            m_Schema.WriteXml(FileName, XmlWriteMode.WriteSchema)
        End Sub

        ''' <summary>Reads the values from the configuration file.</summary>
        Public Sub Read()
            If Not File.Exists(FileName) Then
                Throw New FileNotFoundException(String.Format("No se encontró el archivo de configuración {0}", FileName), FileName)
            End If
            m_Schema = New DataSet(DATASET_NAME)
            m_Schema.ReadXml(FileName)
            Dim oTable As DataTable = m_Schema.Tables(TABLE_NAME)
            If oTable Is Nothing OrElse oTable.Rows.Count = 0 Then
                Throw New InvalidDataException(String.Format("El archivo de configuración {0} no contiene datos", FileName))
            End If
            Dim oRow As DataRow = oTable.Rows(0)
            For Each sField As String In FIELDS
                If oTable.Columns.Contains(sField) AndAlso Not IsDBNull(oRow(sField)) Then
                    SetValue(sField, CLS_Encryption.Decrypt(CStr(oRow(sField))))
                End If
            Next
        End Sub

        ''' <summary>True when the System, Estuder and Pass databases can all be opened.</summary>
        Public Function VerifyConnectionToDatabases() As Boolean
            Return SqlHelper.VerifyDatabaseConnection(SystemConnectionString) _
                AndAlso SqlHelper.VerifyDatabaseConnection(EstuderConnectionString) _
                AndAlso SqlHelper.VerifyDatabaseConnection(PassConnectionString)
        End Function

        Private Function GetValue(ByVal Field As String) As String
            Select Case Field
                Case "Server" : Return Server
                Case "Username" : Return Username
                Case "Password" : Return Password
                Case "DbSystem" : Return DbSystem
                Case "DbEstuder" : Return DbEstuder
                Case "DbPass" : Return DbPass
                Case "SystemConnectionString" : Return m_SystemConnectionString
                Case "EstuderConnectionString" : Return m_EstuderConnectionString
                Case "PassConnectionString" : Return m_PassConnectionString
                Case "ProjectCode" : Return ProjectCode
                Case "ProjectName" : Return ProjectName
                Case "LicenseSerial" : Return LicenseSerial
                Case "LicenseCode" : Return LicenseCode
                Case Else : Return LicenseObjectId
            End Select
        End Function

        Private Sub SetValue(ByVal Field As String, ByVal Value As String)
            Select Case Field
                Case "Server" : Server = Value
                Case "Username" : Username = Value
                Case "Password" : Password = Value
                Case "DbSystem" : DbSystem = Value
                Case "DbEstuder" : DbEstuder = Value
                Case "DbPass" : DbPass = Value
                Case "SystemConnectionString" : m_SystemConnectionString = Value
                Case "EstuderConnectionString" : m_EstuderConnectionString = Value
                Case "PassConnectionString" : m_PassConnectionString = Value
                Case "ProjectCode" : ProjectCode = Value
                Case "ProjectName" : ProjectName = Value
                Case "LicenseSerial" : LicenseSerial = Value
                Case "LicenseCode" : LicenseCode = Value
                Case Else : LicenseObjectId = Value
            End Select
        End Sub
#End Region

    End Class

End Namespace

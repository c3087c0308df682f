Imports System.IO
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>
    ''' A connection to the corporate database (DbMinetra), kept under its name (for example CORP or
    ''' My_MINETRA) as one row of ConfigCorp.xml in the program's folder or the folder given, each
    ''' value encrypted; the file keeps the rows of the other names.
    ''' </summary>
    Public Class CLS_ConfigCorp

        Public Const FILE_NAME As String = "ConfigCorp.xml"
        Private Const TABLE_NAME As String = "ConfigCorp"

        Public Sub New()
            Me.New("My_MINETRA")
        End Sub

        Public Sub New(ByVal ConfigName As String)
            Me.New(ConfigName, AppDomain.CurrentDomain.BaseDirectory)
        End Sub

        Public Sub New(ByVal ConfigName As String, ByVal Path As String)
            Me.ConfigName = ConfigName
            Me.Path = Path
        End Sub

        Public Property ConfigName As String
        Public Property Path As String
        Public Property DbMinetraServer As String = String.Empty
        Public Property DbMinetraUser As String = String.Empty
        Public Property DbMinetraPassword As String = String.Empty
        Public Property DbMinetraDataBase As String = String.Empty

        ''' <summary>The full name of the configuration file.</summary>
        Public ReadOnly Property FileName As String
            Get
                Return IO.Path.Combine(Me.Path, FILE_NAME)
            End Get
        End Property

        Public ReadOnly Property DbMinetraConnectionString As String
            Get
                Return SqlHelper.BuildSQLConnectionString(DbMinetraServer, DbMinetraUser, DbMinetraPassword, DbMinetraDataBase)
            End Get
        End Property

        ''' <summary>Reads the connection kept under ConfigName; the values stay empty when the file has none.</summary>
        Public Sub Read()
            If Not File.Exists(FileName) Then
                Throw New FileNotFoundException(String.Format("No se encontró el archivo de configuración {0}", FileName), FileName)
            End If
            Using oData As New DataSet()
                oData.ReadXml(FileName)
                Dim oTable As DataTable = oData.Tables(TABLE_NAME)
                If oTable Is Nothing OrElse Not oTable.Columns.Contains("Name") Then Exit Sub
                For Each oRow As DataRow In oTable.Rows
                    If String.Equals(oRow("Name").ToString(), ConfigName, StringComparison.OrdinalIgnoreCase) Then
                        DbMinetraServer = CLS_Encryption.Decrypt(oRow("DbMinetraServer").ToString())
                        DbMinetraUser = CLS_Encryption.Decrypt(oRow("DbMinetraUser").ToString())
                        DbMinetraPassword = CLS_Encryption.Decrypt(oRow("DbMinetraPassword").ToString())
                        DbMinetraDataBase = CLS_Encryption.Decrypt(oRow("DbMinetraDataBase").ToString())
                        Exit For
                    End If
                Next
            End Using
        End Sub

        ''' <summary>Writes the connection under ConfigName, replacing the row of that name.</summary>
        Public Sub Save()
            Using oData As New DataSet("CONFIGCORP")
                If File.Exists(FileName) Then oData.ReadXml(FileName)
                Dim oTable As DataTable = If(oData.Tables(TABLE_NAME), oData.Tables.Add(TABLE_NAME))
                Dim oValues As New Dictionary(Of String, String) From {
                    {"Name", ConfigName}, {"DbMinetraServer", CLS_Encryption.Encrypt(DbMinetraServer)}, {"DbMinetraUser", CLS_Encryption.Encrypt(DbMinetraUser)},
                    {"DbMinetraPassword", CLS_Encryption.Encrypt(DbMinetraPassword)}, {"DbMinetraDataBase", CLS_Encryption.Encrypt(DbMinetraDataBase)}}
                For Each sColumn As String In oValues.Keys
                    If Not oTable.Columns.Contains(sColumn) Then oTable.Columns.Add(sColumn, GetType(String))
                Next
                For Each oRow As DataRow In oTable.Select().Where(Function(r) String.Equals(r("Name").ToString(), ConfigName, StringComparison.OrdinalIgnoreCase))
                    oRow.Delete()
                Next
                Dim oNew As DataRow = oTable.NewRow()
                For Each oValue In oValues
                    oNew(oValue.Key) = oValue.Value
                Next
                oTable.Rows.Add(oNew)
                Directory.CreateDirectory(Me.Path)
                oData.WriteXml(FileName, XmlWriteMode.WriteSchema)
            End Using
        End Sub

    End Class

End Namespace

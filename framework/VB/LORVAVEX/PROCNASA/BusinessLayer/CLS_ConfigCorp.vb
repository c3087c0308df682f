Imports System.IO
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>
    ''' The connection to the corporate database (DbMinetra), kept in the program's folder in the
    ''' XML file named after the configuration (for example My_MINETRA.xml), each value encrypted.
    ''' </summary>
    Public Class CLS_ConfigCorp

        Private Const TABLE_NAME As String = "ConfigCorp"

        Public Sub New()
            Me.New("My_MINETRA")
        End Sub

        Public Sub New(ByVal ConfigName As String)
            Me.ConfigName = ConfigName
        End Sub

        Public Property ConfigName As String
        Public Property DbMinetraServer As String = String.Empty
        Public Property DbMinetraUser As String = String.Empty
        Public Property DbMinetraPassword As String = String.Empty
        Public Property DbMinetraDataBase As String = String.Empty

        ''' <summary>The full name of the configuration file.</summary>
        Public ReadOnly Property FileName As String
            Get
                Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigName & ".xml")
            End Get
        End Property

        Public ReadOnly Property DbMinetraConnectionString As String
            Get
                Return SqlHelper.BuildSQLConnectionString(DbMinetraServer, DbMinetraUser, DbMinetraPassword, DbMinetraDataBase)
            End Get
        End Property

        ''' <summary>Reads the connection from the configuration file.</summary>
        Public Sub Read()
            If Not File.Exists(FileName) Then
                Throw New FileNotFoundException(String.Format("No se encontró el archivo de configuración {0}", FileName), FileName)
            End If
            Using oData As New DataSet()
                oData.ReadXml(FileName)
                Dim oTable As DataTable = oData.Tables(TABLE_NAME)
                If oTable Is Nothing OrElse oTable.Rows.Count = 0 Then Exit Sub
                Dim oRow As DataRow = oTable.Rows(0)
                DbMinetraServer = CLS_Encryption.Decrypt(oRow("DbMinetraServer").ToString())
                DbMinetraUser = CLS_Encryption.Decrypt(oRow("DbMinetraUser").ToString())
                DbMinetraPassword = CLS_Encryption.Decrypt(oRow("DbMinetraPassword").ToString())
                DbMinetraDataBase = CLS_Encryption.Decrypt(oRow("DbMinetraDataBase").ToString())
            End Using
        End Sub

    End Class

End Namespace

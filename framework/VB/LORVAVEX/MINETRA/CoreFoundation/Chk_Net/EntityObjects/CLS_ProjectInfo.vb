Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

    ''' <summary>
    ''' A project of a licence: its name and key, and the connection data of its three databases
    ''' (Password = users and keys, Estuder = client configuration, Ebook = the books). An empty
    ''' user means Windows authentication.
    ''' </summary>
    <Serializable()>
    Public Class CLS_ProjectInfo

        Public Property Id As Integer
        Public Property ClientId As Integer
        Public Property ConfigurationName As String
        Public Property CreationDate As DateTime
        Public Property ProjectKey As String

        Public Property EbookServer As String
        Public Property EbookUser As String
        Public Property EbookPassword As String
        Public Property EbookDatabase As String

        Public Property EstuderServer As String
        Public Property EstuderUser As String
        Public Property EstuderPassword As String
        Public Property EstuderDatabase As String

        Public Property PasswordServer As String
        Public Property PasswordUser As String
        Public Property PasswordPassword As String
        Public Property PasswordDatabase As String

        Public Property MinetraServer As String
        Public Property MinetraUser As String
        Public Property MinetraPassword As String
        Public Property MinetraDatabase As String

        Public Property Exe_Version As String
        Public Property IdSerial As Integer
        Public Property LicenseObjectId As String
        Public Property LicenseSerial As String
        Public Property Consecutivo As Integer

        ' The client's contact data that the pick dialog (CC120010) shows.
        Public Property Address As String
        Public Property City As String
        Public Property Phone As String
        Public Property Contact As String
        Public Property OfficePhone As String
        Public Property Fax As String
        Public Property Mobile As String

    End Class

End Namespace

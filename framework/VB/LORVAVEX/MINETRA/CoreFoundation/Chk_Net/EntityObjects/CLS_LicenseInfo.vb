Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

    ''' <summary>
    ''' A licence as the licence server returns it. Nothing here is issued locally.
    ''' </summary>
    <Serializable()>
    Public Class CLS_LicenseInfo

        Public Property Id As Integer
        Public Property ClientId As Integer
        Public Property SerialKey As String
        Public Property LicenseKey As String
        Public Property SecurityCode As String
        Public Property Email As String
        Public Property MaximumProjects As Integer
        Public Property MaximumUsers As Integer
        Public Property ExpirationDate As DateTime

    End Class

End Namespace

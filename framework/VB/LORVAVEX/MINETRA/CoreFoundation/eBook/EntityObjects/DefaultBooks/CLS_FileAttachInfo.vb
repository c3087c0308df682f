Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>Un archivo adjunto a un registro de un programa.</summary>
    Public Class CLS_FileAttachInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property ProgramSec As String
        Public Property IdSec As Integer
        Public Property FileName As String
        Public Property FileData As Byte()
        Public Property FileSize As Long
        Public Property ContentType As String
        Public Property AttachDate As DateTime = DateTime.Now
#End Region

    End Class

End Namespace

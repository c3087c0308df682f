Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    ''' <summary>Los archivos de los campos de tipo TYPE_ATTACHEDFILE: se guardan como adjuntos del libro, del registro y del campo.</summary>
    Public Class CLS_FileFieldAttachmentBAL

        Public Property ConnectionString As String

        ''' <summary>Los bytes del archivo del campo FieldName del registro RecordId del libro; Nothing si no hay.</summary>
        Public Function GetFileData(ByVal BookId As Integer, ByVal BookName As String, ByVal RecordId As Integer, ByVal FieldName As String) As Byte()
            Dim info As CLS_FileAttachInfo = New CLS_InternalBookStore(Of CLS_FileAttachInfo)("ebk_FileAttach", ConnectionString).FindBy(
                New KeyValuePair(Of String, Object)("ProgramSec", BookName), New KeyValuePair(Of String, Object)("IdSec", RecordId),
                New KeyValuePair(Of String, Object)("FileName", FieldName)).FirstOrDefault()
            Return If(info Is Nothing, Nothing, info.FileData)
        End Function

    End Class

End Namespace

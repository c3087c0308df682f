Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>Los archivos adjuntos a los registros de los programas (ebk_FileAttach).</summary>
    Public Class CLS_FileAttach

        Public Property ConnectionString As String

        ''' <summary>Guarda el adjunto (alta si Id = 0); devuelve su Id.</summary>
        Public Function Save(ByVal Info As CLS_FileAttachInfo) As Integer
            If Info.FileData IsNot Nothing Then Info.FileSize = Info.FileData.LongLength
            Return New CLS_InternalBookStore(Of CLS_FileAttachInfo)("ebk_FileAttach", ConnectionString).Save(Info)
        End Function

        ''' <summary>El adjunto del registro IdSec del programa ProgramSec; sin sus bytes si WithData es False. Nothing si no hay.</summary>
        Public Function GetFileAttach(ByVal ProgramSec As String, ByVal IdSec As Integer, ByVal WithData As Boolean) As CLS_FileAttachInfo
            Dim info As CLS_FileAttachInfo = New CLS_InternalBookStore(Of CLS_FileAttachInfo)("ebk_FileAttach", ConnectionString).FindBy(
                New KeyValuePair(Of String, Object)("ProgramSec", ProgramSec), New KeyValuePair(Of String, Object)("IdSec", IdSec)).FirstOrDefault()
            If info IsNot Nothing AndAlso Not WithData Then info.FileData = Nothing
            Return info
        End Function

    End Class

End Namespace

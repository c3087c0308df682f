Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    ''' <summary>El resultado de una importación a un libro: su título y el total de registros.</summary>
    Public Class CLS_ImportMessage
        Public Property Title As String
        Public Property Total As Integer
    End Class

End Namespace

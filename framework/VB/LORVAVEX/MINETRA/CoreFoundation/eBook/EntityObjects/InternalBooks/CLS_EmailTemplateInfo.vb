Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Una plantilla de correo.</summary>
    Public Class CLS_EmailTemplateInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property Name As String
        Public Property DisplayName As String
        Public Property EmailSender As String
        Public Property Subject As String
        Public Property Body As String
#End Region

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El libro interno de plantillas de correo (ebk_EmailTemplate).</summary>
    Public Class CLS_EmailTemplate

        Public Property ConnectionString As String

        ''' <summary>La plantilla de ese nombre; Nothing si no existe.</summary>
        Public Function GetEmailTemplate(ByVal Name As String) As CLS_EmailTemplateInfo
            Return New CLS_InternalBookStore(Of CLS_EmailTemplateInfo)("ebk_EmailTemplate", ConnectionString).FindFirst("Name", Name)
        End Function

        ''' <summary>Guarda la plantilla (alta si Id = 0); devuelve su Id.</summary>
        Public Function Save(ByVal Template As CLS_EmailTemplateInfo) As Integer
            Return New CLS_InternalBookStore(Of CLS_EmailTemplateInfo)("ebk_EmailTemplate", ConnectionString).Save(Template)
        End Function

    End Class

End Namespace

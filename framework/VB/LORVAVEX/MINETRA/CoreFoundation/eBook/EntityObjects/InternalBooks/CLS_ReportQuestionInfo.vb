Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Una pregunta (filtro) que un reporte hace al usuario.</summary>
    Public Class CLS_ReportQuestionInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property ReportId As Integer
        Public Property FilterName As String
        Public Property FilterPrompt As String
        Public Property FieldType As String
        Public Property CompareOperator As String
        Public Property Obligatorio As Boolean
        Public Property DefaultValue As String
        Public Property HelpId As Integer
#End Region

    End Class

End Namespace

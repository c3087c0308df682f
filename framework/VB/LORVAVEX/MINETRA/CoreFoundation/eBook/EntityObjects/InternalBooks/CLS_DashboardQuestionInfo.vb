Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Una pregunta (filtro) de un tablero.</summary>
    Public Class CLS_DashboardQuestionInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property DashboardId As Integer
        Public Property FilterName As String
        Public Property FilterPrompt As String
        Public Property FieldType As String
        Public Property CompareOperator As String
        Public Property Obligatorio As Boolean
#End Region

    End Class

End Namespace

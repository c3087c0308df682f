Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>Una condición de un filtro de plantilla.</summary>
    Public Class CLS_TemplateFilters_Detail

#Region "Propiedades"
        Public Property Id As Integer
        Public Property FilterId As Integer
        Public Property FieldName As String
        Public Property FieldDescription As String
        Public Property FieldBookType As String
        Public Property SectionType As Char = "E"c
        Public Property [Operator] As String
        Public Property VariableName As String
        Public Property Ask As Boolean
        Public Property Obligatorio As Boolean
#End Region

    End Class

End Namespace

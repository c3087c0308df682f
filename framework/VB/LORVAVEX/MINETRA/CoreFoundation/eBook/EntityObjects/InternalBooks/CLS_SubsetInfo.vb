Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Un subconjunto: una vista de datos de un libro o de un reporte.</summary>
    Public Class CLS_SubsetInfo

        Public Enum eSubSetSourceType
            Complete = 0
            Report = 1
            ReportViewer = 2
        End Enum


#Region "Propiedades"
        Public Property Id As Integer
        Public Property Code As String
        Public Property Title As String
        Public Property SourceType As eSubSetSourceType = eSubSetSourceType.Complete
        Public Property SourceId As Integer
        Public Property AllowNew As Boolean
        Public Property AllowEdit As Boolean
        Public Property AllowDelete As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property MultiSelect As Boolean
        Public Property DisplayEmailButton As Boolean
        Public Property DisplayExcelButton As Boolean
        Public Property DisplayPreviewButton As Boolean
#End Region

    End Class

End Namespace

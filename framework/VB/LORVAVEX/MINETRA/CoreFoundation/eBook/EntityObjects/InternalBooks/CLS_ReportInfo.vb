Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Un reporte del libro interno de reportes.</summary>
    Public Class CLS_ReportInfo

        Public Enum eReportType
            [Default] = 0
            SQL_Query = 1
            COMPROBANTE = 2
            Consultas = 3
        End Enum


#Region "Propiedades"
        Public Property Id As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property SQLStatement As String
        Public Property ReportType As eReportType = eReportType.Default
        Public Property ActualizarPorChk As Boolean = True
        Public Property Questions As New List(Of CLS_ReportQuestionInfo)
#End Region

    End Class

End Namespace

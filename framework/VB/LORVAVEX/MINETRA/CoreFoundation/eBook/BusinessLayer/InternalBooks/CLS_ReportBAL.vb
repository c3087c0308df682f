Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El libro interno de reportes (ebk_Report) y sus preguntas (ebk_ReportQuestion).</summary>
    Public Class CLS_ReportBAL

        Public Property ConnectionString As String

        ''' <summary>El reporte de ese nombre con sus preguntas; Nothing si no existe.</summary>
        Public Function GetReport(ByVal Name As String) As CLS_ReportInfo
            Dim info As CLS_ReportInfo = New CLS_InternalBookStore(Of CLS_ReportInfo)("ebk_Report", ConnectionString).FindFirst("Name", Name)
            If info IsNot Nothing Then
                info.Questions = New CLS_InternalBookStore(Of CLS_ReportQuestionInfo)("ebk_ReportQuestion", ConnectionString).FindBy(
                    New KeyValuePair(Of String, Object)("ReportId", info.Id))
            End If
            Return info
        End Function

        ''' <summary>Guarda el reporte (alta si Id = 0) y reemplaza sus preguntas. Devuelve su Id.</summary>
        Public Function Save(ByVal Report As CLS_ReportInfo, ByVal Questions As List(Of CLS_ReportQuestionInfo)) As Integer
            Dim id As Integer = New CLS_InternalBookStore(Of CLS_ReportInfo)("ebk_Report", ConnectionString).Save(Report)
            Dim store As New CLS_InternalBookStore(Of CLS_ReportQuestionInfo)("ebk_ReportQuestion", ConnectionString)
            store.Delete("ReportId", id)
            For Each q As CLS_ReportQuestionInfo In If(Questions, New List(Of CLS_ReportQuestionInfo))
                q.Id = 0
                q.ReportId = id
                store.Save(q)
            Next
            Report.Questions = If(Questions, New List(Of CLS_ReportQuestionInfo))
            Return id
        End Function

    End Class

End Namespace

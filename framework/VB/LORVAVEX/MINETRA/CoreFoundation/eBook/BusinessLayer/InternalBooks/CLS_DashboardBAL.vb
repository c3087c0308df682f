Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El libro interno de tableros (ebk_Dashboard) y sus preguntas (ebk_DashboardQuestion).</summary>
    Public Class CLS_DashboardBAL

        Public Property ConnectionString As String

        ''' <summary>Id del tablero de ese nombre; 0 si no existe.</summary>
        Public Function GetId(ByVal Name As String) As Integer
            Dim info As CLS_DashboardInfo = New CLS_InternalBookStore(Of CLS_DashboardInfo)("ebk_Dashboard", ConnectionString).FindFirst("Name", Name)
            Return If(info Is Nothing, 0, info.Id)
        End Function

        ''' <summary>El tablero Id con sus preguntas; Nothing si no existe.</summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_DashboardInfo
            Dim info As CLS_DashboardInfo = New CLS_InternalBookStore(Of CLS_DashboardInfo)("ebk_Dashboard", ConnectionString).FindFirst("Id", Id)
            If info IsNot Nothing Then
                info.Questions = New CLS_InternalBookStore(Of CLS_DashboardQuestionInfo)("ebk_DashboardQuestion", ConnectionString).FindBy(
                    New KeyValuePair(Of String, Object)("DashboardId", Id))
            End If
            Return info
        End Function

        ''' <summary>Guarda el tablero (alta si Id = 0) y reemplaza sus preguntas. Devuelve su Id.</summary>
        Public Function Save(ByVal Dashboard As CLS_DashboardInfo, ByVal Questions As List(Of CLS_DashboardQuestionInfo)) As Integer
            Dim id As Integer = New CLS_InternalBookStore(Of CLS_DashboardInfo)("ebk_Dashboard", ConnectionString).Save(Dashboard)
            Dim store As New CLS_InternalBookStore(Of CLS_DashboardQuestionInfo)("ebk_DashboardQuestion", ConnectionString)
            store.Delete("DashboardId", id)
            For Each q As CLS_DashboardQuestionInfo In If(Questions, New List(Of CLS_DashboardQuestionInfo))
                q.Id = 0
                q.DashboardId = id
                store.Save(q)
            Next
            Return id
        End Function

    End Class

End Namespace

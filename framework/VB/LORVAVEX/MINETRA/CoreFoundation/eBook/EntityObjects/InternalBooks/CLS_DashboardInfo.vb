Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Un tablero (dashboard).</summary>
    Public Class CLS_DashboardInfo

        Public Enum eDashboardType
            General = 0
            Contabilidad = 1
        End Enum


#Region "Propiedades"
        Public Property Id As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property XMLName As String
        Public Property XMLContent As String
        Public Property DashboardType As eDashboardType = eDashboardType.Contabilidad
        Public Property UpdateByChk As Boolean = True
        Public Property Questions As New List(Of CLS_DashboardQuestionInfo)
#End Region

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Un filtro guardado de una plantilla (ebk_TemplateFilter) con sus condiciones (ebk_TemplateFilterDetail).</summary>
    Public Class CLS_TemplateFilters

#Region "Propiedades"
        Public Property Id As Integer
        Public Property TemplateId As Integer
        Public Property FilterDescription As String
        Public Property FilterSelection As String
        Public Property ModifiedQuery As Boolean
        Public Property FilterCollection As New List(Of CLS_TemplateFilters_Detail)
        Public Property ConnectionString As String

        Public ReadOnly Property FilterId As Integer
            Get
                Return Id
            End Get
        End Property
#End Region

        ''' <summary>Los filtros que coinciden con la plantilla y la descripción del ejemplo, con sus condiciones.</summary>
        Public Shared Function FindBy(ByVal Example As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
            Dim result As List(Of CLS_TemplateFilters) = New CLS_InternalBookStore(Of CLS_TemplateFilters)("ebk_TemplateFilter", Example.ConnectionString).FindByExample(Example)
            Dim details As New CLS_InternalBookStore(Of CLS_TemplateFilters_Detail)("ebk_TemplateFilterDetail", Example.ConnectionString)
            For Each f As CLS_TemplateFilters In result
                f.ConnectionString = Example.ConnectionString
                f.FilterCollection = details.FindBy(New KeyValuePair(Of String, Object)("FilterId", f.Id))
            Next
            Return result
        End Function

        ''' <summary>Guarda el filtro (alta si Id = 0) y reemplaza sus condiciones. Devuelve su Id.</summary>
        Public Function Save() As Integer
            Dim id As Integer = New CLS_InternalBookStore(Of CLS_TemplateFilters)("ebk_TemplateFilter", ConnectionString).Save(Me)
            Dim details As New CLS_InternalBookStore(Of CLS_TemplateFilters_Detail)("ebk_TemplateFilterDetail", ConnectionString)
            details.Delete("FilterId", id)
            For Each d As CLS_TemplateFilters_Detail In FilterCollection
                d.Id = 0
                d.FilterId = id
                details.Save(d)
            Next
            Return id
        End Function

    End Class

End Namespace

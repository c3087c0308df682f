Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

    ''' <summary>Un libro del catálogo (Book_Template).</summary>
    Public Class CLS_BookInfo

        ''' <summary>Estado del libro.</summary>
        Public Enum eStatus
            normal = 0
            Activo = 1
            Borrador = 2
            Available = 3
            RICH_TEXT_ENABLED = 4
        End Enum


#Region "Propiedades"
        Public Property Id As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property HeaderTableName As String
        Public Property DetailTableName As String
        Public Property TemplateId As Integer
        Public Property Status As eStatus = eStatus.normal
        Public Property InitialFolio As Integer = 1
        Public Property ActualFolio As Integer = 1
        Public Property LastUser As String
        Public Property IsForModule As Boolean
#End Region

    End Class

End Namespace

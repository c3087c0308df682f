Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Una tabla de estructura (catálogo de dos columnas).</summary>
    Public Class CLS_TabEstInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property Code As String
        Public Property Description As String
        Public Property TableName As String
        Public Property Field1 As String
        Public Property Field2 As String
        Public Property Header1 As String
        Public Property Header2 As String
#End Region

    End Class

End Namespace

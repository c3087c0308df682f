Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Los datos de conexión a una base de datos.</summary>
    Public Class CLS_DatabaseConnectionInfo

#Region "Propiedades"
        Public Property Server As String
        Public Property Database As String
        Public Property UserName As String
        Public Property Password As String
#End Region

    End Class

End Namespace

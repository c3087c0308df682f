Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>La empresa del proyecto (libro predeterminado de compañía).</summary>
    Public Class CLS_CompaniaInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property Rfc As String
        Public Property RazonSocial As String
#End Region

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>El libro predeterminado de la compañía del proyecto (ebk_Company).</summary>
    Public Class CLS_CompaniaBAL

        Public Property ConnectionString As String

        ''' <summary>La compañía del proyecto; Nothing si aún no se captura.</summary>
        Public Function GetCompaniaInfo() As CLS_CompaniaInfo
            Return New CLS_InternalBookStore(Of CLS_CompaniaInfo)("ebk_Company", ConnectionString).FindBy().FirstOrDefault()
        End Function

        ''' <summary>La ayuda (tabla de estructura) que lista las compañías; devuelve su Id.</summary>
        Public Function GetHelpCompany() As Integer
            Return New CLS_HELP() With {.ConnectionString = ConnectionString}.GetOrCreate("HELP_COMPANY", "Compañías", "ebk_Company", "Rfc", "RazonSocial")
        End Function

    End Class

End Namespace

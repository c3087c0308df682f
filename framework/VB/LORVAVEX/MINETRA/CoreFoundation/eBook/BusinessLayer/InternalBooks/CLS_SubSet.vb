Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El libro interno de subconjuntos (ebk_Subset).</summary>
    Public Class CLS_SubSet

        Public Property ConnectionString As String

        ''' <summary>El subconjunto de ese código; Nothing si no existe.</summary>
        Public Function GetSubSetConfiguration(ByVal Code As String) As CLS_SubsetInfo
            Return New CLS_InternalBookStore(Of CLS_SubsetInfo)("ebk_Subset", ConnectionString).FindFirst("Code", Code)
        End Function

        ''' <summary>Guarda el subconjunto (alta si Id = 0); devuelve su Id.</summary>
        Public Function Save(ByVal Subset As CLS_SubsetInfo) As Integer
            Return New CLS_InternalBookStore(Of CLS_SubsetInfo)("ebk_Subset", ConnectionString).Save(Subset)
        End Function

    End Class

End Namespace

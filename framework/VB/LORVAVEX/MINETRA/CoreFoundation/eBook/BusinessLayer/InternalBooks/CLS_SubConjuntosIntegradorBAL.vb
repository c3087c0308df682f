Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Los subconjuntos asignados a los integradores (ebk_SubConjuntosIntegrador).</summary>
    Public Class CLS_SubConjuntosIntegradorBAL

        Public Property ConnectionString As String

        Public Function Save(ByVal Info As CLS_SubConjuntosIntegradorInfo) As Integer
            Return New CLS_InternalBookStore(Of CLS_SubConjuntosIntegradorInfo)("ebk_SubConjuntosIntegrador", ConnectionString).Save(Info)
        End Function

    End Class

End Namespace

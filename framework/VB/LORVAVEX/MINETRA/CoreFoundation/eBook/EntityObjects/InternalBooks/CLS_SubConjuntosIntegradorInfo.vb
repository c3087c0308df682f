Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Un subconjunto asignado a un integrador.</summary>
    Public Class CLS_SubConjuntosIntegradorInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property IntegradorId As Integer
        Public Property SubconjuntoId As Integer
        Public Property SubconjuntoName As String
#End Region

    End Class

End Namespace

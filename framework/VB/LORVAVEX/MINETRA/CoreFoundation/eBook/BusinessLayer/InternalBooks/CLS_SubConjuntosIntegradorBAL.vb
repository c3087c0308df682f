Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_SubConjuntosIntegradorBAL

    End Class

End Namespace

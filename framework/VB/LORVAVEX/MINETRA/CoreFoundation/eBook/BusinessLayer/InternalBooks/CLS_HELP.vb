Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Las ayudas (listas de búsqueda) de los campos: tablas de estructura.</summary>
    Public Class CLS_HELP
        Inherits CLS_TAB_EST

    End Class

End Namespace

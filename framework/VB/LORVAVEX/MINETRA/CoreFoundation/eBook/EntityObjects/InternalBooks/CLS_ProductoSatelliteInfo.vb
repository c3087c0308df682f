Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    Public Class CLS_ProductoSatelliteInfo

    End Class

End Namespace

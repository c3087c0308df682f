Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    Public Class CLS_ProductoSatelliteBAL

    End Class

End Namespace

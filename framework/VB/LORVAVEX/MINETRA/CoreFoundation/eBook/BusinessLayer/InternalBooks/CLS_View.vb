Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Una vista de un libro: una plantilla hija (ParentTemplate) con los campos que muestra.</summary>
    Public Class CLS_View
        Inherits CLS_Template

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

    ''' <summary>La plantilla de libro, bajo el nombre de la capa de datos con que la llaman los complementos de pago.</summary>
    Public Class CLS_Template
        Inherits BusinessLayer.CLS_Template

    End Class

End Namespace

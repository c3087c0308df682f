Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>Libro NOM10_0 (comprobantes CFDI).</summary>
    Public Class CLS_Nom10_0_Info

        ''' <summary>Nombre del libro (Book_Template.BOOK_NAME).</summary>
        Public Const NameEntity As String = "NOM10_0"

    End Class

End Namespace

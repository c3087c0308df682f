Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>Libro FACT01_0 (comprobantes CFDI).</summary>
    Public Class CLS_Fact01_0_Info

        ''' <summary>Nombre del libro (Book_Template.BOOK_NAME).</summary>
        Public Const NameEntity As String = "FACT01_0"

    End Class

End Namespace

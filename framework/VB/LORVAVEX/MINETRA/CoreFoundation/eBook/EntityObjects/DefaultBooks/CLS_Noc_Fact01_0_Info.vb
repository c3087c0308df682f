Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>Libro NOC_FACT01_0 (comprobantes CFDI).</summary>
    Public Class CLS_Noc_Fact01_0_Info

        ''' <summary>Nombre del libro (Book_Template.BOOK_NAME).</summary>
        Public Const NameEntity As String = "NOC_FACT01_0"

    End Class

End Namespace

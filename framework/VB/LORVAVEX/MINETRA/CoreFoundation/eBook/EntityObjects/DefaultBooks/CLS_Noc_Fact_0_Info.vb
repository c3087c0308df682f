Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>Libro NOC_FACT_0 (comprobantes CFDI).</summary>
    Public Class CLS_Noc_Fact_0_Info

        ''' <summary>Nombre del libro (Book_Template.BOOK_NAME).</summary>
        Public Const NameEntity As String = "NOC_FACT_0"

    End Class

End Namespace

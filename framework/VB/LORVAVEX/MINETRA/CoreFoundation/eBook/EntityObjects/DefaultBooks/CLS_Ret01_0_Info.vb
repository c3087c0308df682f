Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks

    ''' <summary>Libro RET01_0 (comprobantes CFDI).</summary>
    Public Class CLS_Ret01_0_Info

        ''' <summary>Nombre del libro (Book_Template.BOOK_NAME).</summary>
        Public Const NameEntity As String = "RET01_0"

    End Class

End Namespace

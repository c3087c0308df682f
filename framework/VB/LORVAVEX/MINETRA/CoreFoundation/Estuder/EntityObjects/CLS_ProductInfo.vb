Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>The version of the program that last laid the project's databases.</summary>
    Public Class CLS_ProductInfo

        Public Property EstuderVersion As String

    End Class

End Namespace

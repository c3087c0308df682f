Namespace LORVAVEX.PROCNASA.BusinessLayer

    ''' <summary>The book of the report of CFDIs imported from the SAT, when the project has one.</summary>
    Partial Class CLS_Config99

        ''' <summary>Name of the book that holds the report of imported SAT documents; empty when the project has none.</summary>
        Public Property ImportedDocSATBookName As String = String.Empty

    End Class

End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

    ''' <summary>Columnas que el motor pone en cada tabla de libro.</summary>
    Public Class FieldNames
        ''' <summary>Llave (identidad) del encabezado; en el detalle, la referencia a su encabezado.</summary>
        Public Const ID As String = "NUM_DOC"
        ''' <summary>Llave (identidad) de un renglón de detalle.</summary>
        Public Const DetailID As String = "NUM_DET"
        Public Const DTCreated As String = "DTCreated"
        Public Const DTUpdated As String = "DTUpdated"
    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>El catálogo de orígenes de los comprobantes.</summary>
    Public Class CLS_gOrigen

        Public Property ConnectionString As String

        ''' <summary>La ayuda que lista los orígenes; devuelve su Id.</summary>
        Public Function GetOrCreateHelp() As Integer
            Return New CLS_HELP() With {.ConnectionString = ConnectionString}.GetOrCreate("HELP_GORIGEN", "Orígenes", "gOrigen", "Clave", "Descripcion")
        End Function

    End Class

End Namespace

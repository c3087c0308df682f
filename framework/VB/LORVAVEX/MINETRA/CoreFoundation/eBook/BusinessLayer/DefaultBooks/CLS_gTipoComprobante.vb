Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>El catálogo de tipos de comprobante.</summary>
    Public Class CLS_gTipoComprobante

        Public Property ConnectionString As String

        ''' <summary>La ayuda que lista los tipos de comprobante; devuelve su Id.</summary>
        Public Function GetOrCreateHelp() As Integer
            Return New CLS_HELP() With {.ConnectionString = ConnectionString}.GetOrCreate("HELP_GTIPOCOMPROBANTE", "Tipos de comprobante", "gTipoComprobante", "Clave", "Descripcion")
        End Function

    End Class

End Namespace

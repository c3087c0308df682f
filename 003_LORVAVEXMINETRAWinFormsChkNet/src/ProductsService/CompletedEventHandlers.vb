' The generated pieces of the ProductsService web reference that were missing: the delegates of its Completed events and the actions of a CLS_ReglaInfo (its Accion).
Namespace ProductsService

    Public Delegate Sub GetHistorialVersionesCompletedEventHandler(ByVal sender As Object, ByVal e As GetHistorialVersionesCompletedEventArgs)
    Public Delegate Sub GetInstalacionCompletedEventHandler(ByVal sender As Object, ByVal e As GetInstalacionCompletedEventArgs)
    Public Delegate Sub GetLastProductsCompletedEventHandler(ByVal sender As Object, ByVal e As GetLastProductsCompletedEventArgs)
    Public Delegate Sub GetProductosCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductosCompletedEventArgs)
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

    Partial Public Class CLS_ReglaInfo
        Public Enum enumCLS_ReglaInfoAccion
            ACTUALIZAR_BASE_DE_DATOS = 1
            INSTALAR_PRODUCTO = 2
            EJECUTAR_CHK = 3
        End Enum
    End Class

End Namespace

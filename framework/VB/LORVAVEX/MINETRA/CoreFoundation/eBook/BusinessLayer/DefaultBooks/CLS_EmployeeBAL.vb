Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

    ''' <summary>El libro predeterminado de empleados: la base de la que los satélites derivan su manejo de empleados.</summary>
    Public Class CLS_EmployeeBAL

    End Class

End Namespace

Namespace LORVAVEX.PROCNASA.BusinessLayer.Params

    ''' <summary>The book of yearly diesel quotas: its name, its fields and the messages of its errors.</summary>
    Public NotInheritable Class CLS_CuotasAnualesDiesel_Params

        Private Sub New()
        End Sub

        Public Const s_Bookname As String = "CuotasAnualesDiesel"
        Public Const s_Id As String = "NUM_DOC"
        Public Const s_Anio As String = "Anio"
        Public Const s_Mes As String = "Mes"
        Public Const s_Cuota As String = "Cuota"
        Public Const s_PrecioDiesel As String = "PrecioDiesel"

        Public Const SE_ELEMENTONULO_MESS As String = "No se recibió la cuota a guardar."
        Public Const SE_DESCONOCIDO_MENS As String = "No se encontró la cuota solicitada."
        Public Const SE_TABLA_NO_RETORNADA_MENS As String = "No se obtuvo la tabla del libro {0}."
        Public Const SE_EXCEPTION_GUARDAR_MESS As String = "Error al guardar la cuota anual de diésel: {0}"
        Public Const SE_EXCEPTION_ACTUALIZAR_MESS As String = "Error al actualizar la cuota anual de diésel: {0}"
        Public Const SE_EXCEPTION_TOTALPORID_MESS As String = "Error al contar las cuotas anuales de diésel: {0}"
        Public Const SE_EXCEPTION_GETBYID_MESS As String = "Error al obtener la cuota anual de diésel: {0}"

    End Class

End Namespace

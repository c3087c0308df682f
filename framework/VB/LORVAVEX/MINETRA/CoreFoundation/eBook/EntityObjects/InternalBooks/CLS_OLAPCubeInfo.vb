Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Un cubo OLAP sobre un reporte.</summary>
    Public Class CLS_OLAPCubeInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property Name As String
        Public Property Description As String
        Public Property ReportSourceId As Integer
        Public Property AllowExportExcel As Boolean
        Public Property AllowPrintPreview As Boolean
#End Region

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El libro interno de cubos OLAP (ebk_OLAPCube).</summary>
    Public Class CLS_OLAPCube

        Public Property ConnectionString As String

        Public Function FindBy(ByVal Example As CLS_OLAPCubeInfo) As List(Of CLS_OLAPCubeInfo)
            Return New CLS_InternalBookStore(Of CLS_OLAPCubeInfo)("ebk_OLAPCube", ConnectionString).FindByExample(Example)
        End Function

        Public Function Save(ByVal Cube As CLS_OLAPCubeInfo) As Integer
            Return New CLS_InternalBookStore(Of CLS_OLAPCubeInfo)("ebk_OLAPCube", ConnectionString).Save(Cube)
        End Function

    End Class

End Namespace

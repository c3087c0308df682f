Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El libro interno de tablas de estructura (ebk_TabEst): catálogos de clave y descripción.</summary>
    Public Class CLS_TAB_EST

        Public Property ConnectionString As String

        Public Function FindBy(ByVal Example As CLS_TabEstInfo) As List(Of CLS_TabEstInfo)
            Return New CLS_InternalBookStore(Of CLS_TabEstInfo)("ebk_TabEst", ConnectionString).FindByExample(Example)
        End Function

        Public Function Insert(ByVal Info As CLS_TabEstInfo) As Integer
            Info.Id = 0
            Return New CLS_InternalBookStore(Of CLS_TabEstInfo)("ebk_TabEst", ConnectionString).Save(Info)
        End Function

        ''' <summary>La tabla de ayuda de ese código (la crea sobre TableName si no existe); devuelve su Id.</summary>
        Friend Function GetOrCreate(ByVal Code As String, ByVal Description As String, ByVal TableName As String, ByVal Field1 As String, ByVal Field2 As String) As Integer
            Dim found As List(Of CLS_TabEstInfo) = FindBy(New CLS_TabEstInfo() With {.Code = Code})
            If found.Count > 0 Then Return found(0).Id
            Return Insert(New CLS_TabEstInfo() With {.Code = Code, .Description = Description, .TableName = TableName,
                                                     .Field1 = Field1, .Field2 = Field2, .Header1 = "Clave", .Header2 = "Descripción"})
        End Function

    End Class

End Namespace

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>Verifica (y crea si faltan) las tablas del motor de libros en la base de libros del proyecto.</summary>
    Public Class CLS_InternalBook_StructVerification

        ''' <summary>La tabla de avance (ProgressTableDataTable) cuyo primer renglón recibe el mensaje del paso.</summary>
        Public Property ProgressTable As DataTable
        Public Property ConnectionString As String

        Public Sub ExecuteBookVerification()
            If ProgressTable IsNot Nothing AndAlso ProgressTable.Rows.Count > 0 AndAlso ProgressTable.Columns.Contains("Message") Then
                ProgressTable.Rows(0)("Message") = "Verificando la estructura de los libros internos"
            End If
            CLS_BookSchema.Verify(New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString)
        End Sub

    End Class

End Namespace

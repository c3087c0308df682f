Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El libro interno de botones de los programas (ebk_Button).</summary>
    Public Class CLS_Button

        Public Property ConnectionString As String

        ''' <summary>Los botones que coinciden con los datos dados del ejemplo.</summary>
        Public Function FindBy(ByVal Example As CLS_ButtonInfo) As List(Of CLS_ButtonInfo)
            Return New CLS_InternalBookStore(Of CLS_ButtonInfo)("ebk_Button", ConnectionString).FindByExample(Example)
        End Function

        ''' <summary>Guarda el botón (alta si Id = 0); devuelve su Id.</summary>
        Public Function Save(ByVal Button As CLS_ButtonInfo) As Integer
            Return New CLS_InternalBookStore(Of CLS_ButtonInfo)("ebk_Button", ConnectionString).Save(Button)
        End Function

        ''' <summary>Guarda en el botón Id la imagen del archivo IconPath.</summary>
        Public Sub UploadIconImageFile(ByVal Id As Integer, ByVal IconPath As String, ByVal User As String)
            If String.IsNullOrEmpty(IconPath) OrElse Not IO.File.Exists(IconPath) Then Return
            CLS_BookSql.ExecuteNonQuery("UPDATE [ebk_Button] SET IconImage = @img, IconPath = @path, IconUser = @user, DTUpdated = GETDATE() WHERE Id = @id",
                                        New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString,
                                        New SqlParameter("@img", SqlDbType.VarBinary, -1) With {.Value = IO.File.ReadAllBytes(IconPath)},
                                        New SqlParameter("@path", IconPath), New SqlParameter("@user", If(CObj(User), DBNull.Value)), New SqlParameter("@id", Id))
        End Sub

    End Class

End Namespace

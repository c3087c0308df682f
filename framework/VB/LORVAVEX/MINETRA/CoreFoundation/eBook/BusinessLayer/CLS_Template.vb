Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>Una plantilla de libro (Book_Template) con sus campos; una vista es una plantilla hija de la del libro.</summary>
    Public Class CLS_Template

#Region "Propiedades"
        Public Property Id As Integer
        Public Property Description As String
        Public Property Version As String
        Public Property BookId As Integer
        Public Property ParentTemplate As Integer
        Public Property Fields As New CLS_Template_Field_Collection()
        Public Property ConnectionString As String
#End Region

#Region "Constructores"
        Public Sub New()
        End Sub

        ''' <summary>Carga la plantilla del libro o la vista de ese nombre; si no existe queda vacía (Id = 0) con esa descripción.</summary>
        Public Sub New(ByVal Name As String)
            Me.Description = Name
            Load(CLS_BookCatalog.GetTemplateRow("BOOK_NAME = @v OR (PARENT_TEMPLATE IS NOT NULL AND DESCRIPTION = @v)", Name, Connection))
        End Sub

        ''' <summary>Carga la plantilla Id.</summary>
        Public Sub New(ByVal Id As Integer)
            Load(CLS_BookCatalog.GetTemplateRow("IDTEMPLATE = @v", Id, Connection))
        End Sub
#End Region

#Region "Métodos"
        Private ReadOnly Property Connection As String
            Get
                Return New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString
            End Get
        End Property

        Private Sub Load(ByVal r As DataRow)
            If r Is Nothing Then Return
            Id = CInt(r("IDTEMPLATE"))
            Description = If(IsDBNull(r("DESCRIPTION")), Description, CStr(r("DESCRIPTION")))
            Version = If(IsDBNull(r("VERSION")), Nothing, CStr(r("VERSION")))
            BookId = If(IsDBNull(r("BOOK_ID")), Id, CInt(r("BOOK_ID")))
            ParentTemplate = If(IsDBNull(r("PARENT_TEMPLATE")), 0, CInt(r("PARENT_TEMPLATE")))
            Fields = CLS_BookCatalog.GetFields(Id, Connection)
        End Sub

        ''' <summary>Guarda la plantilla (alta si Id = 0) y reemplaza sus campos. Devuelve su Id.</summary>
        Public Function Save() As Integer
            Dim prms As SqlParameter() = {
                New SqlParameter("@desc", If(CObj(Description), DBNull.Value)), New SqlParameter("@ver", If(CObj(Version), DBNull.Value)),
                New SqlParameter("@book", If(BookId > 0, CObj(BookId), DBNull.Value)),
                New SqlParameter("@parent", If(ParentTemplate > 0, CObj(ParentTemplate), DBNull.Value)), New SqlParameter("@id", Id)}
            If Id > 0 Then
                CLS_BookSql.ExecuteNonQuery("UPDATE [Book_Template] SET DESCRIPTION = @desc, VERSION = @ver, BOOK_ID = @book, PARENT_TEMPLATE = @parent, DTUpdated = GETDATE() WHERE IDTEMPLATE = @id",
                                            Connection, prms)
            Else
                Id = Convert.ToInt32(CLS_BookSql.ExecuteScalar("INSERT INTO [Book_Template] (DESCRIPTION, VERSION, BOOK_ID, PARENT_TEMPLATE) OUTPUT INSERTED.IDTEMPLATE VALUES (@desc, @ver, @book, @parent)",
                                                               Connection, prms))
            End If
            CLS_BookCatalog.SaveFields(Id, If(Fields, New CLS_Template_Field_Collection()), Connection)
            Return Id
        End Function
#End Region

    End Class

End Namespace

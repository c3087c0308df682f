Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>
    ''' La definición de un libro que instala un satélite: el libro, la versión de su plantilla y la plantilla.
    ''' Create lo da de alta (o lo pone al día) en el catálogo y crea sus tablas.
    ''' </summary>
    Public Class CLS_BookStructure

#Region "Propiedades"
        ''' <summary>El ensamblado (o la conexión) que define el libro.</summary>
        Public Property AssemblyName As String
        Public Property Book As CLS_BookInfo
        Public Property Version As String
        Public Property Template As CLS_Template
#End Region

        Public Sub New(ByVal AssemblyName As String, ByVal Book As CLS_BookInfo, ByVal Version As String, ByVal Template As CLS_Template)
            Me.AssemblyName = AssemblyName
            Me.Book = Book
            Me.Version = Version
            Me.Template = Template
        End Sub

        ''' <summary>Da de alta o pone al día el libro en la base de libros; devuelve su Id.</summary>
        Public Function Create(ByVal ConnectionString As String) As Integer
            Book.Id = CLS_BookCatalog.CreateOrUpdateBook(Book, Version, Template, AssemblyName, New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString)
            Book.TemplateId = Book.Id
            Return Book.Id
        End Function

    End Class

End Namespace

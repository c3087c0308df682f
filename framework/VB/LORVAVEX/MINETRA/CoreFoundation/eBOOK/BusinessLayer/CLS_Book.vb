Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    ''' <summary>Consulta del catálogo de libros.</summary>
    Public Class CLS_Book

        Public Property ConnectionString As String

        Private ReadOnly Property Connection As String
            Get
                Return New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString
            End Get
        End Property

        ''' <summary>El libro BookName; Nothing si no existe.</summary>
        Public Function GetBook(ByVal BookName As String) As CLS_BookInfo
            Return CLS_BookCatalog.GetBook(BookName, Connection)
        End Function

        ''' <summary>Id del libro BookName; 0 si no existe.</summary>
        Public Function GetId(ByVal BookName As String) As Integer
            Dim info As CLS_BookInfo = GetBook(BookName)
            Return If(info Is Nothing, 0, info.Id)
        End Function

        ''' <summary>Id del libro BookName; 0 si no existe.</summary>
        Public Function GetBookId(ByVal BookName As String) As Integer
            Return GetId(BookName)
        End Function

    End Class

End Namespace

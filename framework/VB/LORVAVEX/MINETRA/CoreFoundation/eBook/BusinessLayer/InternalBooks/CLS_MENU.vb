Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>El menú de los satélites del proyecto (NIVMEN00).</summary>
    Public Class CLS_MENU

        Public Property ConnectionString As String

        Private ReadOnly Property Connection As String
            Get
                Return New CLS_MAESTRA() With {.ConnectionString = ConnectionString}.ConnectionString
            End Get
        End Property

        ''' <summary>Quita del menú las opciones del satélite ProgramCode.</summary>
        Public Function DeleteSatelliteMenu(ByVal ProgramCode As String) As Integer
            Return CLS_BookSql.ExecuteNonQuery("DELETE FROM [NIVMEN00] WHERE ProgramCode = @code", Connection, New SqlParameter("@code", If(CObj(ProgramCode), DBNull.Value)))
        End Function

        ''' <summary>Id de la opción de menú del tipo de opción OptionTypeId; 0 si no hay.</summary>
        Public Function GetIdNIVMEN00(ByVal OptionTypeId As Integer) As Integer
            Dim r As Object = CLS_BookSql.ExecuteScalar("SELECT TOP (1) Id FROM [NIVMEN00] WHERE OptionTypeId = @id", Connection, New SqlParameter("@id", OptionTypeId))
            Return If(r Is Nothing OrElse IsDBNull(r), 0, CInt(r))
        End Function

    End Class

End Namespace

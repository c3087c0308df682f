Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Un producto (satélite) del proyecto: el libro interno de productos (ebk_ProductoSatellite).</summary>
    Public Class CLS_ProductoSatelliteInfo

#Region "Propiedades"
        Public Property Id As Integer
        Public Property Name As String
        Public Property FullName As String
        Public Property Description As String
        Public Property Version As String
        Public Property Status As Integer
        Public Property URL As String
        Public Property ExeFile As String
        ''' <summary>El icono en base 64.</summary>
        Public Property Icon As String
        Public Property SerialNumber As String
        Public Property SerialKey As String
        Public Property NumberUsers As Integer
        Public Property ProductDate As DateTime
        Public Property CreationDate As DateTime
        Public Property InstallationDate As DateTime
        Public Property ExpirationDate As DateTime
        Public Property DaysToExpiration As Integer
        Public Property ClientId As Integer
#End Region

    End Class

End Namespace

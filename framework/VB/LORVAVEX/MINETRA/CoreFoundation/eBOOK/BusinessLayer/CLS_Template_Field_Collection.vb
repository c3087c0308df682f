Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

    ''' <summary>Los campos de una plantilla.</summary>
    Public Class CLS_Template_Field_Collection
        Inherits List(Of CLS_Template_Fields)

        ''' <summary>El campo FieldName de la sección SectionType ('E' / 'D'); Nothing si no está.</summary>
        Public Function GetField(ByVal FieldName As String, ByVal SectionType As Char) As CLS_Template_Fields
            Return Me.Find(Function(f) String.Equals(f.FieldName, FieldName, StringComparison.OrdinalIgnoreCase) AndAlso
                                       Char.ToUpperInvariant(f.SectionType) = Char.ToUpperInvariant(SectionType))
        End Function

        ''' <summary>Si hay un campo de ese nombre en alguna sección.</summary>
        Public Overloads Function Contains(ByVal FieldName As String) As Boolean
            Return Me.Exists(Function(f) String.Equals(f.FieldName, FieldName, StringComparison.OrdinalIgnoreCase))
        End Function

    End Class

End Namespace

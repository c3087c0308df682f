Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

    ''' <summary>Un campo de la plantilla de un libro (Book_Template_Fields): su columna física y cómo se captura.</summary>
    Public Class CLS_Template_Fields

#Region "Propiedades"
        Public Property Id As Integer
        Public Property FieldName As String
        Public Property Description As String
        ''' <summary>Tipo SQL de la columna (NVARCHAR(255), BIGINT...) o tipo de captura del motor (TYPE_ATTACHEDFILE...).</summary>
        Public Property FieldType As String
        ''' <summary>'E' encabezado, 'D' detalle.</summary>
        Public Property SectionType As Char = "E"c
        Public Property Length As Integer
        Public Property Width As Integer
        Public Property Coord_X As Integer
        Public Property Coord_Y As Integer
        Public Property TabIndex As Integer
        Public Property Hide As Boolean
        Public Property Read_Only As Boolean
        Public Property Letter As String
        Public Property isMandatory As Boolean
        Public Property isPassword As Boolean
        Public Property Documentation As String
        Public Property DefaultValue As String
        Public Property DisplayFormat As String
        Public Property HelpId As Integer
        Public Property BaseField As Integer
#End Region

    End Class

End Namespace

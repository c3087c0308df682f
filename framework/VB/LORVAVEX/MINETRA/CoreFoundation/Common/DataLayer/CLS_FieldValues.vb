Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

    ''' <summary>
    ''' Un valor que se escribe en una columna de un libro (InsertinBook / UpdateinBook).
    ''' </summary>
    Public Class CLS_FieldValues

#Region "Propiedades"
        Public Property FieldName As String
        Public Property Value As Object
        Public Property FieldType As ModEnums.FieldType = ModEnums.FieldType.Text
#End Region

#Region "Constructores"
        Public Sub New()
        End Sub

        Public Sub New(ByVal FieldName As String, ByVal Value As Object, ByVal FieldType As ModEnums.FieldType)
            Me.FieldName = FieldName
            Me.Value = Value
            Me.FieldType = FieldType
        End Sub
#End Region

    End Class

End Namespace

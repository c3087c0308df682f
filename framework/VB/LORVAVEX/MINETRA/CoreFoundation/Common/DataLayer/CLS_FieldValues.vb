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

        ''' <summary>El tipo se toma del valor: número, fecha, booleano o texto.</summary>
        Public Sub New(ByVal FieldName As String, ByVal Value As Object)
            Me.New(FieldName, Value, KindOf(Value))
        End Sub

        Private Shared Function KindOf(ByVal Value As Object) As ModEnums.FieldType
            If Value Is Nothing Then Return ModEnums.FieldType.Text
            Select Case Type.GetTypeCode(Value.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                    Return ModEnums.FieldType.Integer
                Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return ModEnums.FieldType.Decimal
                Case TypeCode.DateTime
                    Return ModEnums.FieldType.DateTime
                Case TypeCode.Boolean
                    Return ModEnums.FieldType.TrueFalse
            End Select
            Return ModEnums.FieldType.Text
        End Function
#End Region

    End Class

End Namespace

Imports System.ComponentModel
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace Procnasa.System

    ''' <summary>Extensions on enumerations.</summary>
    Public Module EnumExtensions

        ''' <summary>The text of the value's Description attribute, or the value's name when it has none.</summary>
        <Extension()>
        Public Function ToDescription(ByVal Value As [Enum]) As String
            Dim oField As FieldInfo = Value.GetType().GetField(Value.ToString())
            If oField Is Nothing Then Return Value.ToString()
            Dim oAttribute As DescriptionAttribute = CType(Attribute.GetCustomAttribute(oField, GetType(DescriptionAttribute)), DescriptionAttribute)
            Return If(oAttribute Is Nothing, Value.ToString(), oAttribute.Description)
        End Function

    End Module

End Namespace

Namespace MinetraData.v5.Common

    ''' <summary>Formatos de despliegue de un campo de plantilla (CLS_Template_Fields.DisplayFormat, cadena de formato de .NET).</summary>
    Public NotInheritable Class efld_Format
        ''' <summary>Número con dos decimales y separador de miles.</summary>
        Public Const Numeric_2 As String = "n2"
    End Class

End Namespace

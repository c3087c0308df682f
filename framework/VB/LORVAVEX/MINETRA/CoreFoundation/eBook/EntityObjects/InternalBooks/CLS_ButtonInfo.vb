Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>Un botón de la barra de opciones de un programa.</summary>
    Public Class CLS_ButtonInfo

        Public Enum eType
            ButtonAction = 0
            MinetraElement = 1
            MinetraParametersElement = 2
            OptionsProcessElement = 3
            ExecutableFile = 4
            ExecutableApplication = 5
        End Enum


#Region "Propiedades"
        Public Property Id As Integer
        Public Property IdConfiguracion As Integer
        Public Property ProgramName As String
        Public Property ProgramSectionName As String
        Public Property Prompt As String
        Public Property Description As String
        Public Property Order As Integer
        Public Property IconPath As String
        Public Property ProcessType As eType = eType.ButtonAction
        Public Property MinetraOptionType As Object
        Public Property OptionTypeId As String
        Public Property MinetraParameters As String
        Public Property ExeFullPath As String
        Public Property ExeParameters As String
        Public Property Enabled As Boolean = True
#End Region

    End Class

End Namespace

Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes

Namespace LORVAVEX.PROCNASA

    ''' <summary>
    ''' The values the whole program shares: the configuration of the project in use, the corporate
    ''' (DbMinetra) configuration, the user signed in, and the fixed names and paths.
    ''' A module, so that Visual Basic reaches its members as [GLOBAL].CONFIG or, with
    ''' Imports LORVAVEX.PROCNASA.GLOBAL, as CONFIG; C# reaches them as GLOBAL.CONFIG or through
    ''' using static LORVAVEX.PROCNASA.GLOBAL.
    ''' </summary>
    Public Module [GLOBAL]

#Region "Configuración"
        ''' <summary>Connection configuration of the project in use.</summary>
        Public CONFIG As New CLS_Config99()
        ''' <summary>Connection configuration of the corporate database (DbMinetra).</summary>
        Public CONFIG_CORP As New CLS_ConfigCorp()
        ''' <summary>The user signed in.</summary>
        Public gUsuario As CLS_USUARIO
#End Region

#Region "Constantes"
        Public Const PROJECT_NAME As String = "Chk_Net"
        Public Const cModulo As String = "Chk_Net"
        Public Const EVENT_SOURCE As String = "Minetra"
        Public Const EVENT_LOGNAME As String = "Application"

        ''' <summary>The encrypted list of projects of this machine, relative to the program's folder.</summary>
        Public ReadOnly PATH_USERS As String = IO.Path.Combine("Minetra", "Studer", "Projects.xml")

        ' StepCustom keys of the background tasks that load and migrate projects.
        Public Const UpdateProgressStart As String = "UPDATE_PROGRESS_START"
        Public Const UpdateProgressStop As String = "UPDATE_PROGRESS_STOP"
        Public Const UpdateProgressError As String = "UPDATE_PROGRESS_ERROR"
        Public Const UpdateProgressProject As String = "UPDATE_PROGRESS_PROJECT"
        Public Const LoadUpdatImport As String = "LOAD_UPDATE_IMPORT"
        Public Const LoadUpdatProject As String = "LOAD_UPDATE_PROJECT"

        ''' <summary>Text formats.</summary>
        Public Class FORMATS
            ''' <summary>Dates as SQL Server style 103 reads them.</summary>
            Public Const [DATE] As String = "dd/MM/yyyy"
        End Class
#End Region

    End Module

End Namespace

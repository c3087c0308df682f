' Holds one project's processing record, including its positions, identity, progress, step, type,
' status and message texts, with no logic or validation.
Namespace Controls
Public Class ProcessStatus

    Public Property Index As Integer
    Public Property ProjectIndex As Integer
    Public Property ProjectId As Integer
    Public Property ProjectName As String
    ''' <summary>
    ''' No range is enforced here, so whatever sets this value must keep it within its expected
    ''' bounds.
    ''' </summary>
    Public Property Progress As Decimal
    Public Property StepProcess As MigrateProjectsXtraUserControl.StepProcess
    Public Property TypeProcess As MigrateProjectsXtraUserControl.TypeProcess
    Public Property Status As LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.Funciones.StatusProcess
    Public Property Message As String
    Public Property MessageError As String

End Class
End Namespace

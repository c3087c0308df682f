Imports System.Threading

Namespace LORVAVEX.PROCNASA.BackgroundTask

    ''' <summary>
    ''' Runs a piece of work on its own thread and lets it report back: each FireEvent raises
    ''' GralCallBack on the thread that created this object when that thread has a synchronization
    ''' context (a window's thread), so the handlers may touch the window; otherwise on the caller's thread.
    ''' </summary>
    Public Class CLS_BackgroundCallBack

        ''' <summary>StepCustom keys of the install and verification steps.</summary>
        Public NotInheritable Class CallBackStep
            Public Const StepComplete As String = "INSTALL_CURRENT_STEP"
            Public Const VerificationStep As String = "STEP_VERIFICATION"
            Public Const InstallAlert As String = "INSTALL_ALERT"
        End Class

        ''' <summary>StepCustom keys of the stages of a verification or update.</summary>
        Public NotInheritable Class CallBackGeneralStep
            Public Const BeginVerification As String = "BEGIN_VERIFICATION"
            Public Const EndVerification As String = "END_VERIFICATION"
            Public Const ErrorVerification As String = "ERROR_VERIFICATION"
            Public Const FinalizeVerification As String = "ENABLE_EVENTS"
            Public Const EndProductUpdate As String = "TOOL_UPDATE_COMPLETED_STEP"
        End Class

        Private ReadOnly m_Context As SynchronizationContext

        Public Event GralCallBack(ByVal sender As Object, ByVal e As CLS_BackgroundResponse)

        Public Sub New()
            m_Context = SynchronizationContext.Current
        End Sub

        ''' <summary>The thread of the work in progress.</summary>
        Public Property ThreadToRun As Thread

        ''' <summary>True once Abort was asked for.</summary>
        Public Property CancellationPending As Boolean

        ''' <summary>Starts the work on its thread.</summary>
        Public Sub RunMethod(ByVal Method As Thread)
            CancellationPending = False
            ThreadToRun = Method
            Method.IsBackground = True
            Method.Start()
        End Sub

        ''' <summary>Stops the work: marks it cancelled and aborts its thread.</summary>
        Public Sub Abort()
            CancellationPending = True
            If ThreadToRun IsNot Nothing AndAlso ThreadToRun.IsAlive Then ThreadToRun.Abort()
        End Sub

        ''' <summary>Reports to the handlers of GralCallBack.</summary>
        Public Sub FireEvent(ByVal Response As CLS_BackgroundResponseInfo)
            Dim e As New CLS_BackgroundResponse(Response)
            If m_Context Is Nothing OrElse SynchronizationContext.Current Is m_Context Then
                RaiseEvent GralCallBack(Me, e)
            Else
                m_Context.Send(Sub(state) RaiseEvent GralCallBack(Me, e), Nothing)
            End If
        End Sub

    End Class

    ''' <summary>The arguments of GralCallBack.</summary>
    Public Class CLS_BackgroundResponse
        Inherits EventArgs

        Public Sub New(ByVal Response As CLS_BackgroundResponseInfo)
            Me.Response = Response
        End Sub

        Public Property Response As CLS_BackgroundResponseInfo
    End Class

    ''' <summary>What a step of the work reports.</summary>
    Public Class CLS_BackgroundResponseInfo
        Public Property StepCustom As String = String.Empty
        Public Property MssgGral As String = String.Empty
        Public Property MssgDet As String = String.Empty
        Public Property MssgError As String = String.Empty
        Public Property StrValue As String = String.Empty
        Public Property IntValue As Integer
        Public Property BoolValue As Boolean
        Public Property TableValue As DataTable
        Public Property Obj As Object
    End Class

End Namespace

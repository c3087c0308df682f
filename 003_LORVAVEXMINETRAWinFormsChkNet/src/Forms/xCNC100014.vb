' Manages a product-download screen whose work runs on a background thread. On first activation
' the form builds the callback object and splash, then starts LoadInstance. LoadInstance checks
' connectivity and the project, updates the product tables, and reports each stage through
' TaskBackground.FireEvent. Handle_Notification receives those reports and, by the StepCustom
' value, shows or hides the splash, reloads the grid or shows a message. The shared bEnableEvents
' flag blocks button handlers while work is pending. TaskBackground and LoadingSplash exist only
' after the first activation, and both LoadInstance and Handle_Notification depend on them.
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Controls


Namespace Forms

Public Class xCNC100014

#Region "Declarations"

    Private GridSelection As LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection
    ''' <summary>
    ''' Created once in Activated; every FireEvent call in LoadInstance comes back through it to
    ''' Handle_Notification.
    ''' </summary>
    Private TaskBackground As CLS_BackgroundCallBack
    ''' <summary>
    ''' Created once in Activated; shown on UpgradeTask and hidden on ShowDialogInstance and
    ''' ShowSplashMessage.
    ''' </summary>
    Private LoadingSplash As CTRL_LoadingSplash
    ''' <summary>
    ''' Backing field for Project; the setter also copies the value to the grid user control.
    ''' </summary>
    Private mProject As CLS_ProjectInfo

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Activated fires each time the form gains focus, so clearing bStart first limits this setup
    ''' to the first activation.
    ''' </summary>
    Private Sub xCNC100014_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If bStart Then
            bStart = False
            If bEnableEvents Then
                'Deshabilito la ejecucion de eventos
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                Try
                    Me.Text = My.Resources.FORM_NAME_100014
                    Me.FormNameBarStaticItem.Caption = Me.Name
                    Me.UserNameBarStaticItem.Caption = String.Empty

                    ' The handler is attached before the thread starts so that no early
                    ' notification from LoadInstance is lost.
                    TaskBackground = New CLS_BackgroundCallBack
                    AddHandler TaskBackground.GralCallBack, AddressOf Me.Handle_Notification
                    LoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Basic, DevExpress.Utils.HorzAlignment.Default)

                    'Inicializo y Ejecuto un Hilo que se llamara asincronicamente
                    TaskBackground.RunMethod(New System.Threading.Thread(Sub() Me.LoadInstance(Me.Project)))


                    'Si el proyecto viene pre definido significa que el form se abre en modo de edicion
                    If Me.Project IsNot Nothing Then
                        ' A preset Project counts as edit mode, and its configuration name is
                        ' added to the title. The background load has already started at this
                        ' point.
                        Me.Text = Me.Text & String.Format(My.Resources.Frm_CandS_ActualizarTexto100014, Me.Project.ConfigurationName)
                    End If

                Catch ex As Exception
                    Dim Mssg As String = String.Format(My.Resources.Frm_CandS_ErrorGenerico100014, ex.Message)
                    'EVENTOS NT
                    LORVAVEX.PROCNASA.BusinessLayer.CLS_EventLog.WriteToEventLog(Mssg, "Minetra", System.Diagnostics.EventLogEntryType.Error, "Application")
                    MessageBox.Show(Mssg)
                Finally
                    ' Events are re-enabled here although the thread may still be running.
                    ' LoadInstance without bAll never sends UpgradeTask, so nothing disables them
                    ' again during the initial load.
                    Me.SetProgramMessage(String.Empty)
                    'Habilito la ejecucion de eventos
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Opens xProducts modally over the owning form. The owner is then refreshed through a
    ''' late-bound LoadData call.
    ''' </summary>
    Private Sub NextBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles NextBarButtonItem.ItemClick
        'Si habilito la ejecucion de eventos
        If bEnableEvents Then
            'Deshabilito la ejecucion de eventos
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                Using frm As New xProducts
                    frm.EstuderMainForm = Me.FindForm()

                    frm.ShowDialog(Me.FindForm())

                    'Solamente si el form padre es el estudiar, ejecuto el loadata
                    With CObj(Me.FindForm())
                        Try
                            ' The call is late-bound through CObj, and any exception is swallowed,
                            ' so an owner form without LoadData is skipped quietly.
                            .LoadData()
                        Catch ex As Exception

                        End Try
                    End With
                End Using

            Catch ex As Exception

                MessageBox.Show(String.Format(My.Resources.Frm_CandS_ErrorCargarInit100010, ex.Message))

            Finally
                Me.SetProgramMessage(String.Empty)
                'Habilito la ejecucion de eventos
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' This handler does not clear bEnableEvents itself. The UpgradeTask notification sent from
    ''' LoadInstance with bAll True disables events and shows the splash. The later
    ''' ShowSplashMessage restores the cursor.
    ''' </summary>
    Private Sub UpdateVersionsBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles UpdateVersionsBarButtonItem.ItemClick
        'Si habilito la ejecucion de eventos
        If bEnableEvents Then
            Me.Cursor = Cursors.WaitCursor
            Try
                TaskBackground.RunMethod(New System.Threading.Thread(Sub() Me.LoadInstance(Me.Project, True)))
            Catch ex As Exception

                MessageBox.Show(String.Format(My.Resources.Frm_CandS_ErrorCargarCab100001, ex.Message))

            End Try
        End If
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Runs on the background thread and reports only through FireEvent. bAll True selects
    ''' UpdateTableProducts; the default, used on activation, selects UpdateVersionsTableProducts.
    ''' </summary>
    Private Sub LoadInstance(ByVal Project As CLS_ProjectInfo, Optional ByVal bAll As Boolean = False)
        Try
            If bAll Then
                TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.UpgradeTask, .MssgGral = My.Resources.Frm_ChkNet_TareaInternet100012, .MssgDet = My.Resources.Frm_ChkNet_TareaInternetDet100012})
            End If

            If LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_ProductsProcess.IsConectedToInternet Then

                ' Example: a project with a serial but Id 0 fails this test. It produces a
                ' ShowDialogInstance with the no-license message, followed by ShowSplashMessage
                ' from Finally.
                If Project IsNot Nothing AndAlso Not String.IsNullOrEmpty(Project.LicenseSerial) AndAlso Project.Id > 0 Then
                    If bAll Then
                        ' UpdateGrid is sent only when the update call returns True. A False
                        ' result changes nothing on screen apart from the final splash reset.
                        If LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_ProductsProcess.UpdateTableProducts(Project) Then
                            'Finalizando la ejecucion del hilo en backGround, informo al Hilo principal para que actualice la grilla
                            TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.UpdateGrid})
                        End If
                    Else
                        If LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_ProductsProcess.UpdateVersionsTableProducts(Project) Then
                            'Finalizando la ejecucion del hilo en backGround, informo al Hilo principal para que actualice la grilla
                            TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.UpdateGrid})
                        End If
                    End If

                Else
                    TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.ShowDialogInstance, .MssgGral = My.Resources.Frm_CandS_NoLicencia100014})
                End If
            Else
                TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.ShowDialogInstance, .MssgGral = My.Resources.Frm_ChkNet_NoIdentificaInternet100012})
            End If

        Catch ex As Exception
            ' A full update shows the exception text. The versions-only load shows a fixed message
            ' instead.
            If bAll Then
                TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.ShowDialogInstance, .MssgGral = String.Format(My.Resources.Frm_ChkNet_ErrorTareaInternet100012, ex.Message)})
            Else
                TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.ShowDialogInstance, .MssgGral = My.Resources.Frm_ChkNet_ErrorTareaInternet100012VerSim})
            End If
        Finally
            'Finalizando la ejecucion del hilo en backGround, informo al Hilo principal para que se restablezca la lista de controles
            TaskBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Constants.ShowSplashMessage})
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on StepCustom by string comparison with the resource constants. Unknown values
    ''' fall through with no effect.
    ''' </summary>
    Private Sub Handle_Notification(ByVal sender As Object, ByVal e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case My.Resources.Constants.UpgradeTask
                    ' Blocks other button handlers until a ShowDialogInstance or ShowSplashMessage
                    ' notification arrives.
                    bEnableEvents = False
                    LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet)
                Case My.Resources.Constants.UpdateGrid
                    Me.DownloadSatellitesXtraUserControl1.LoadData()
                Case My.Resources.Constants.ShowDialogInstance
                    ' Re-enables events before the blocking MessageBox, so the form is usable once
                    ' the message is closed.
                    bEnableEvents = True
                    LoadingSplash.Hide()
                    MessageBox.Show(e.Response.MssgGral, My.Resources.Frm_NuevoProyecto100015, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case My.Resources.Constants.ShowSplashMessage
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                    LoadingSplash.Hide()
            End Select

        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Frm_CandS_ErrorHandleNotification100014, ex.Message))
        End Try
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' The setter keeps the form and the grid control on the same project. Setting it before the
    ''' first activation makes the title show edit mode.
    ''' </summary>
    Public Property Project As CLS_ProjectInfo
        Get
            Return mProject
        End Get
        Set(ByVal value As CLS_ProjectInfo)
            mProject = value
            Me.DownloadSatellitesXtraUserControl1.Project = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps no state of its own and reads and writes straight through to the grid user control.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            Return Me.DownloadSatellitesXtraUserControl1.LicenseServiceProxy
        End Get
        Set(ByVal value As CLS_LicenseServiceProxy)
            Me.DownloadSatellitesXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property
#End Region

End Class

End Namespace

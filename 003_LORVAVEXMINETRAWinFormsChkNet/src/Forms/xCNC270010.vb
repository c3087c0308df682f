' A wizard form that checks the requirements for a satellite package named by SatelliteName and
' SatelliteVersion, then installs or updates it. Load fills the verification grid and picks the
' backup default. Committing the welcome page starts verification on a worker thread through
' Installer.CallBack. Committing WizardPage3 fills the install-steps grid and starts
' InstallProcess on another thread. Both threads report back through the callback's GralCallBack
' event, which Installer_CallBack routes by StepCustom to update grid rows, enable buttons and
' change pages. The flags Result, _abortProcess, VerificationComplete and _isBackgroundProcess are
' shared between these handlers and decide the cancel behaviour and the final page text.
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_Process
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_SatelliteInstaller
Imports LORVAVEX.MINETRA.CoreFoundation
Imports System.Threading
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports System.IO
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Forms
Partial Public Class xCNC270010
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Declarations"

    'Propiedades
    Public Property SatelliteName As String
    Public Property SatelliteVersion As String
    ''' <summary>
    ''' Handed to the installer as ProyectINFOInstall when the welcome page is committed, and to
    ''' InstallDependency when a dependency must be installed.
    ''' </summary>
    Public Property ProyectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
    ''' <summary>
    ''' Used together with NameForm: when both are set and no install is running, cancelling the
    ''' wizard also closes NameForm.
    ''' </summary>
    Public Property EnableForm As Boolean
    Public Property NameForm As Form

    'Listado de proyectos Actualizados
    Private ReadOnly ProyectCollection As New List(Of CLS_SatelliteInstaller.CLS_ProjectInfo)
    ''' <summary>
    ''' Owns the CallBack object through which every background thread is started, aborted and
    ''' reported back to this form.
    ''' </summary>
    Private ReadOnly Installer As New CLS_SatelliteInstaller
    Private ReadOnly _projectInfo As New CLS_SatelliteInstaller.CLS_ProjectInfo
    Private LoadingSplash As CTRL_LoadingSplash
    ''' <summary>
    ''' Copied from Installer.VerifyComplete after each verification run. While False, moving to the
    ''' third wizard page asks the user to confirm.
    ''' </summary>
    Private VerificationComplete As Boolean = False
    Public Installdependence As Boolean = False
    Private _process As CLS_Process
    ''' <summary>
    ''' The log path chosen in InstallProcess. If the file exists when WizardPage1 validates, its
    ''' lines are appended to the final message.
    ''' </summary>
    Private _lgfileName As String
    ''' <summary>
    ''' Set from Installer.installComplete when InstallProcess returns, and set True by FinishTask
    ''' when DeleteZip completes at 100. It selects the final message and the abort navigation.
    ''' </summary>
    Public Result As Boolean = False
    ''' <summary>
    ''' Set True just before the install thread starts. From then on, Cancel asks for confirmation
    ''' and aborts instead of closing the form.
    ''' </summary>
    Private _isBackgroundProcess As Boolean = False
    ''' <summary>
    ''' Set when the user confirms a cancel. FinishTask and INSTALL_RESULT handling read it to
    ''' change navigation and suppress error pop-ups.
    ''' </summary>
    Private _abortProcess As Boolean = False
    ''' <summary>
    ''' Rows of the verification grid. Each row is located by its Proceso column value when a
    ''' STEP_VERIFICATION report arrives.
    ''' </summary>
    Private _stepsVerifyDefault As DataTable
    ''' <summary>
    ''' Rows of the install-steps grid. They are built only when WizardPage3 is committed, so
    ''' install reports before that have no table to search.
    ''' </summary>
    Private _stepsDefault As DataTable
    Private _keepRunning As Boolean = False
    ''' <summary>
    ''' Passed to the installer and to FillDefaultSteps. It also skips the large-backup prompt,
    ''' because no backup question applies to a DLL-only update.
    ''' </summary>
    Public Property OnlyUpdateDlls As Boolean = False

#End Region

#Region "Methods"

    Sub New()

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Runs on a worker thread started by the welcome page commit or the reverify button. It copies
    ''' name and version into the installer, runs the check, then records whether it completed.
    ''' </summary>
    Public Sub VerificationRequirement()
        Try

            Installer.SatelliteName = Me.SatelliteName
            Installer.SatelliteVersion = Me.SatelliteVersion
            Installer.VerifyRequirementstInstall()
            VerificationComplete = Installer.VerifyComplete
        Catch ex As Exception
            MessageBox.Show($"Ha ocurrido el siguiente error al Verificar: {ex.Message}", MessageTitle.Information,
                               MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread started by WizardPage3's commit. It sets the shared static paths
    ''' in CLS_Process.PathFiles, makes sure the log folder exists, configures the installer and
    ''' runs the installation. The call blocks until NewInstallSatellites returns.
    ''' </summary>
    Private Sub InstallProcess()
        Try
            'Objeto de descarga
            Dim nPath = New CLS_SatelliteInstaller.CLS_Processes.CLS_PathFiles(SatelliteName, String.Empty, SatelliteVersion)
            'Propiedades estaticas globales
            CLS_Process.PathFiles.MainPath = nPath.MainPath

            CLS_Process.PathFiles.DownloadFullFolderName = nPath.DownloadFullFolderName
            CLS_Process.PathFiles.DownloadFullFileName = nPath.DownloadFullFileName

            'Verifico existe el directorio
            If Not Directory.Exists(nPath.LogFullFileName.Substring(0, nPath.LogFullFileName.LastIndexOf(ext.LogFile) + 1)) Then
                Directory.CreateDirectory(nPath.LogFullFileName.Substring(0, nPath.LogFullFileName.LastIndexOf(ext.LogFile) + 1))
            End If
            _lgfileName = nPath.LogFullFileName
            Installer.KeepDownloadedFile = False
            Installer.isInstallProcess = True
            ' These three settings must be in place before NewInstallSatellites runs, because they
            ' are read during the install.
            Installer.OnlyUpdateDlls = OnlyUpdateDlls

            'PRODUCT INFO
            Dim nProductInfo = New CLS_SatelliteInstaller.CLS_ProductInfo With {.Name = SatelliteName, .NewVersion = SatelliteVersion}
            Installer.NewInstallSatellites(nProductInfo)

            ' Read only after the install call returns. FinishTask can already have set Result
            ' True from a DeleteZip report in the meantime.
            Result = Installer.installComplete


        Catch ex As Exception

            ' Failures are reported through the callback as INSTALL_RESULT, so Installer_CallBack
            ' shows them the same way as step errors.
            Installer.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "INSTALL_RESULT", .MssgGral = ex.Message})

        End Try

    End Sub

    Private Function GeneralActionProcess(e As CLS_Process.StepType) As Boolean
        Try
            Return True
        Catch
        End Try
    End Function

    'Transform CurrentStep update to verify 
    Private Function ConvertCurrentStepToVerifyStep(e As StatusStep) As Integer

        Dim stepId As Integer

        ' Maps the five update step values onto their StepType counterparts, so the lookup in
        ' _stepsDefault uses the ids stored in the Proceso column. Any other step keeps its own
        ' numeric value unchanged.
        Select Case e.CurrentStep

            Case CLS_Process.StepTypeUpdate.UnzipSatellite
                stepId = CLS_Process.StepType.UnzipSatellite

            Case CLS_Process.StepTypeUpdate.MoveFiles
                stepId = CLS_Process.StepType.MoveFiles

            Case CLS_Process.StepTypeUpdate.BackupDB
                stepId = CLS_Process.StepType.BackupDB

            Case CLS_Process.StepTypeUpdate.CHK
                stepId = CLS_Process.StepType.CHK

            Case CLS_Process.StepTypeUpdate.DeleteZip
                stepId = CLS_Process.StepType.DeleteZip

            Case Else
                stepId = e.CurrentStep

        End Select

        Return stepId

    End Function

    ''' <summary>
    ''' Called for every install step report after its grid row is updated. It decides when the
    ''' wizard may move on and to which page.
    ''' </summary>
    Private Sub FinishTask(e As StatusStep)

        Select Case e.Status

            ' Success is recognised only when DeleteZip reports Completed at 100. Completed on any
            ' other step changes nothing here.
            Case CLS_Process.StatusStepType._Completed
                If e.CurrentStep = CLS_Process.StepTypeUpdate.DeleteZip AndAlso e.ProgressAmount = 100 Then
                    WizardPage1.AllowNext = True
                    WizardPage1.AllowCancel = False
                    'Se concluyo el proceso
                    Result = True
                    CHK_NET_UpdatesWizardControl.SelectedPage = CompletionWizardPage1
                End If
            Case CLS_Process.StatusStepType._Error
                ' Errors are fired again as INSTALL_RESULT. This re-enters Installer_CallBack,
                ' which shows the message and moves to the completion page unless the message is
                ' marked SKIP or the user aborted.
                Installer.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "INSTALL_RESULT", .MssgGral = e.Message})

        End Select


        ' After a user abort, download reports below 100 are ignored. The page changes once the
        ' download reports 100 without success, or any report's message contains [SKIP]. For
        ' example, DownloadSatellite at 40 is skipped; at 100 with Result False, the completion
        ' page is shown.
        If _abortProcess Then

            If Not (e.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite AndAlso e.ProgressAmount <> 100) Then

                If (Not Result AndAlso e.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite) OrElse (Not String.IsNullOrEmpty(e.Message) AndAlso e.Message.Contains("[SKIP]")) Then
                    WizardPage1.AllowNext = True
                    CHK_NET_UpdatesWizardControl.SelectedPage = CompletionWizardPage1
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Prepares titles and labels, checks the required properties, wires the callback, fills the
    ''' verification grid and sets the backup default. This must all happen before either page
    ''' commit starts a thread.
    ''' </summary>
    Private Sub xCNC270010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Text = $"{Me.Text} {SatelliteName} (Versión {SatelliteVersion})"
            Me.CHK_NET_UpdatesWizardControl.Text = CHK_NET_UpdatesWizardControl.Text.Replace("{0}", $"{SatelliteName} (Versión {SatelliteVersion})")
            FormNameBarStaticItem.Caption = Me.Name
            Me.CHK_NET_UpdatesWizardControl.NextText = "Continuar"
            Me.LabelControl1.Text = String.Format(Me.LabelControl1.Text, SatelliteName)
            Me.LabelControl3.Text = String.Format(Me.LabelControl3.Text, SatelliteName, SatelliteVersion)

            ' The check runs after the labels are formatted, so they already show the empty
            ' values. The throw skips all setup below, and the Catch shows the message.
            If String.IsNullOrEmpty(SatelliteName) OrElse String.IsNullOrEmpty(SatelliteVersion) Then
                Throw New Exception("Debe completar las propiedades del Actualizador de Satélites para proceder.")
            End If

            ' The callback and its handler must exist before any RunMethod call, because every
            ' thread reports progress through GralCallBack.
            Installer.CallBack = New CLS_BackgroundCallBack
            AddHandler Installer.CallBack.GralCallBack, AddressOf Installer_CallBack
            LoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Normal, HorzAlignment.Default)

            ' The image collection is stored statically before the grid is filled, so
            ' GetImageFromCollection can turn each step status into a grid image.
            CLS_Process.StatusImageCollection = ImageCollection1
            _stepsVerifyDefault = CLS_Process.FillDefaultStepsVerify()
            Me.GridControl2.DataSource = _stepsVerifyDefault

            Dim eConfig = New CLS_ClientConfiguration().GetConfig()
            If eConfig IsNot Nothing Then

                ' Daily clears the backup default, and Weekly sets it. Monthly sets it unless the
                ' project database was already backed up today. Any other frequency, or a missing
                ' configuration, leaves the checkbox and doBackup unchanged. Changing Checked also
                ' raises CheckEdit1_CheckedChanged, which writes the same value.
                Select Case eConfig.BackupFrecuency
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency.Daily
                        Me.CheckEdit1.Checked = False
                        Installer.doBackup = False

                    Case CLS_EstuderConfigurationInfo.backupsFrecuency.Weekly
                        Me.CheckEdit1.Checked = True
                        Installer.doBackup = True
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency.Monthly

                        Dim nBuisinessService = New CLS_LicenseServiceProxy
                        nBuisinessService.LicenseServiceActive()
                        ' The project code from the global configuration selects the project whose
                        ' EbookDatabase is checked. Only the date part is compared, so a backup at
                        ' any time today counts.
                        Dim lastBackup = SqlHelper.VerifyLastBackup(nBuisinessService.GetProject(CInt(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.ProjectCode)).EbookDatabase).Date
                        If lastBackup = Date.Now.Date Then
                            Me.CheckEdit1.Checked = False
                            Installer.doBackup = False
                        Else
                            Me.CheckEdit1.Checked = True
                            Installer.doBackup = True
                        End If
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show($"Ha ocurrido el siguiente error al leer las propiedades del Actualizador de satélites: {ex.Message}",
                            MessageTitle.Information, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Fixes the button captions and stops going back from WizardPage3. It hands the project info
    ''' to the installer before verification starts, because the check reads ProyectINFOInstall.
    ''' </summary>
    Private Sub xCNC270010_PageCommit(sender As Object, e As EventArgs) Handles WelcomeWizardPage1.PageCommit
        Try
            Me.CHK_NET_UpdatesWizardControl.NextText = "Continuar"
            Me.CHK_NET_UpdatesWizardControl.FinishText = "Finalizar"
            Me.WizardPage3.AllowBack = False
            Installer.ProyectINFOInstall = ProyectInfo
            ' Verification runs on its own thread; its results come back through Installer_CallBack
            ' as STEP_VERIFICATION.
            Installer.CallBack.RunMethod(New Thread(Sub() VerificationRequirement()))
        Catch ex As Exception
            Me.WizardPage1.AllowCancel = True
            MessageBox.Show($"Ha ocurrido el siguiente error al verificar {ex.Message}", MessageTitle.Information,
                               MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub CompletionWizardPage1_PageCommit(sender As Object, e As EventArgs) Handles CompletionWizardPage1.PageCommit
    End Sub

    'Closing Wizzard
    Private Sub xCNC270010_FormClosing(sender As Object, e As CancelEventArgs) Handles CHK_NET_UpdatesWizardControl.CancelClick

        Try
            ' Despite its name, this handles the wizard's Cancel button. Setting e.Cancel keeps
            ' the wizard from acting on the click itself, so this code decides between aborting
            ' and closing.
            e.Cancel = True
            If _isBackgroundProcess Then
                Dim response = MessageBox.Show("ADVERTENCIA:Desea cancelar el proceso, una vez cancelado esta acción no se puede revertir",
                                MessageTitle.Advert, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                ' A confirmed cancel only sets the abort flag and asks the callback to abort.
                ' Navigation to the completion page is left to FinishTask and the INSTALL_RESULT
                ' handling.
                If response = DialogResult.Yes Then
                    _abortProcess = True
                    WizardPage1.AllowCancel = False
                    Installer.CallBack.Abort()

                End If
            Else
                'Esto es para cuando lo llama la herramienta de actualizaciones
                If EnableForm = True AndAlso NameForm IsNot Nothing Then
                    NameForm.Close()
                End If
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show($"Ha ocurrido el siguiente error al cancelar el proceso de Actualizar : {ex.Message}",
                            MessageTitle.Information, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub xCNC270010_FormClosing1(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try
            Dim formInstall As New Process
            ' The title compared against running processes uses "eBook" for the "eBook Estándar"
            ' package and the satellite name for any other package.
            Dim windowTitle As String = CStr(IIf(SatelliteName = "eBook Estándar", "eBook", SatelliteName))
            For Each runningProcess As Object In Process.GetProcesses
                If runningProcess.MainWindowTitle = windowTitle Then
                End If
            Next

        Catch ex As Exception
            Console.WriteLine($"Error al cerrar el form xCNC27003: {ex.Message}")
        End Try
    End Sub

    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click

        Try

            ' Verification is restarted only when no thread was run yet or the last one has
            ' finished, so this button never starts a second one alongside it.
            If IsNothing(Installer.CallBack.ThreadToRun) OrElse Not Installer.CallBack.ThreadToRun.IsAlive Then
                Installer.CallBack.RunMethod(New Thread(Sub() VerificationRequirement()))

            End If
        Catch ex As Exception
            MessageBox.Show($"Ha ocurrido el siguiente error al verificar {ex.Message}", MessageTitle.Information,
                               MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    Private Sub WizardPage2_PageCommit(sender As Object, e As EventArgs) Handles WizardPage3.PageCommit

        Try

            ' The prompt appears only for a full update with backup on and a backup size of 5 or
            ' more. For example, a size of 7 asks the user, and answering No turns the backup off
            ' before the step list is built.
            If Installer.doBackup AndAlso Not OnlyUpdateDlls AndAlso Installer.backupSize >= 5 Then
                Dim response = MessageBox.Show($"Recuerde el proceso de backup es el más lento del proceso, el espacio aproximado a realizar el backup es de {Installer.backupSize} 'Gbs', y puede demorar varios minutos..., " + " ¿ Desea continuar con el hacer el backup ?",
                                       MessageTitle.Information, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If response = DialogResult.No Then
                    Installer.doBackup = False
                End If
            End If

            ' This flag is set before the thread starts, so a Cancel pressed during the install
            ' already asks for confirmation.
            _isBackgroundProcess = True
            Me.CHK_NET_UpdatesWizardControl.NextText = "Cancelar"
            ' The step table is built after the backup decision, so its rows match the doBackup
            ' value the installer will use.
            _stepsDefault = CLS_Process.FillDefaultSteps(OnlyUpdateDlls, Installer.doBackup)
            Me.GridControl1.DataSource = _stepsDefault
            ' Next on the last work page stays disabled until DeleteZip completes, ENABLE_EVENTS
            ' arrives or the abort path enables it.
            WizardPage1.AllowNext = False
            Installer.CallBack.RunMethod(New Thread(Sub() InstallProcess()))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub xCNC270010_PageValidating(ByVal sender As Object, ByVal e As WizardPageChangingEventArgs) Handles CHK_NET_UpdatesWizardControl.SelectedPageChanging
        Try
            ' Pages(2) is the third page in the wizard's collection. Moving to it while
            ' verification is incomplete asks the user, and answering No cancels the page change.
            If e.Page.Equals(Me.CHK_NET_UpdatesWizardControl.Pages(2)) AndAlso Not VerificationComplete Then
                Dim response = MessageBox.Show($"Esta seguro desea continuar sin verificar los Requerimiento? se recomienda presionar en el botón NO y presionar REVERIFICAR para optener el estado de la instalación",
                                             MessageTitle.Information, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                If response = DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Despite its name, this runs when WizardPage1 validates. Without success, it replaces the
    ''' completion text with the abort or error message and then appends any log contents.
    ''' </summary>
    Private Sub WizardControl1_FinishClick(ByVal sender As Object, ByVal e As WizardPageValidatingEventArgs) Handles WizardPage1.PageValidating
        Try
            'End Wizzard
            CompletionWizardPage1.AllowCancel = False

            If Not Result Then
                Dim resultado As String = String.Empty
                If _abortProcess Then
                    resultado = "El proceso de actualización no ha sido completado, se canceló la instalación por parte del usuario."
                Else
                    resultado = "El proceso {0} encontró errores, por el cual no puede concluir satisfactoriamente, comuníquese con el Administrador de la aplicación."
                End If

                ' Only the error text has a {0} placeholder, so the satellite name is inserted
                ' there. The abort text passes through Format unchanged.
                LabelControl3.Text = String.Format(resultado, SatelliteName)
            End If

            If IO.File.Exists(_lgfileName) Then
                LabelControl3.Text = $"{LabelControl3.Text}{vbNewLine}{vbNewLine} <size=+1>{vbNewLine}Se ha generado un archivo de Log que resume el proceso ejecutado, el archivo está en la ruta Mis Documentos:{vbNewLine}" +
                    $"{String.Join(vbNewLine, IO.File.ReadAllLines(_lgfileName))}<size=-1>"
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Routes every report from the background threads by its StepCustom value. Unknown values are
    ''' ignored, and any exception here ends in the error box at the bottom.
    ''' </summary>
    Private Sub Installer_CallBack(sender As Object, e As CLS_BackgroundResponse)

        Try
            Dim installStep As StatusStep
            Dim verifyStep As StatusVerifyStep
            Select Case e.Response.StepCustom

                Case "TOOL_UPDATE_COMPLETED_STEP"
                    bEnableEvents = False

                Case "INSTALL_CURRENT_STEP"

                    ' A missing object, or one that is not a StatusStep, ends the handler
                    ' silently, so FinishTask is not called for it.
                    If e.Response.Obj Is Nothing Then Exit Sub
                    installStep = TryCast(e.Response.Obj, StatusStep)
                    If installStep Is Nothing Then Exit Sub 'break

                    'Obtengo el Id a buscar en el Grid
                    Dim rowSearch As String = String.Empty
                    Dim idStep As Integer = ConvertCurrentStepToVerifyStep(installStep)
                    ' Builds a DataTable filter; for BackupDB it is "[Proceso]=5". If no row matches,
                    ' the grid is left unchanged but FinishTask still runs.
                    rowSearch = String.Format("[{0}]={1}", CLS_Process.ColumnNames.Proceso, idStep)

                    Dim row As DataRow
                    Dim rows() As DataRow = _stepsDefault.Select(rowSearch)

                    ' Only the first matching row is updated. A negative ProgressAmount keeps the
                    ' previous progress value, and a Nothing message keeps the previous message.
                    If Not rows Is Nothing AndAlso rows.Count > 0 Then

                        row = rows(0)
                        row.BeginEdit()
                        row.Item(CLS_Process.ColumnNames.Estatus) = CLS_Process.GetImageFromCollection(installStep.Status)
                        If installStep.ProgressAmount >= 0 Then row.Item(CLS_Process.ColumnNames.Producto) = installStep.ProgressAmount
                        If Not installStep.Message Is Nothing Then row.Item(CLS_Process.ColumnNames.Mensaje) = installStep.Message
                        row.EndEdit()
                    End If

                    'Finaliza la accion, Un verify o un Update
                    FinishTask(installStep)

                Case "STEP_VERIFICATION"

                    ' The message is trimmed without a Nothing check, so a report without a
                    ' message throws and ends in the error box.
                    verifyStep = TryCast(e.Response.Obj, StatusVerifyStep)
                    If verifyStep Is Nothing Then Exit Sub

                    'Obtengo el Id a buscar en el Grid
                    Dim rowSearch As String = String.Empty
                    rowSearch = String.Format("[{0}]={1}", CLS_Process.ColumnNames.Proceso, CInt(verifyStep.CurrentStep))

                    Dim rows() As DataRow = _stepsVerifyDefault.Select(rowSearch)

                    If Not rows Is Nothing AndAlso rows.Count > 0 Then
                        With rows(0)
                            .BeginEdit()
                            .Item(CLS_Process.ColumnNames.Estatus) = CLS_Process.GetImageFromCollection(verifyStep.Status)
                            .Item(CLS_Process.ColumnNames.Mensaje) = verifyStep.Message.Trim
                            .EndEdit()
                        End With
                    End If

                    ' Only the Dependence step decides whether WizardPage3 may move on. Any other
                    ' step report disables Next, so Next stays enabled only when the last report
                    ' was a Dependence step without error.
                    If verifyStep.CurrentStep = CLS_Process.VerifySteps.Dependence Then

                        If verifyStep.Status = CLS_Process.StatusStepType._Error Then
                            '"Proyecto 1 v2.0.1.0 encontró Error:{mensaje de error}. 
                            '¿Desea instalar la dependencia? Si(Install) - No( Mensaje de error y cerramos el Actualizador y el Proyecto"
                            Me.WizardPage3.AllowNext = False
                            ' OK hides this form and runs InstallDependency with this form passed
                            ' in. Cancel explains that dependencies are required and closes the
                            ' updater.
                            Dim response = MessageBox.Show(verifyStep.Message, MessageTitle.Question, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                            If response = DialogResult.OK Then
                                Dim nProcesses As New CLS_SatelliteInstaller.CLS_Processes
                                Me.Hide()
                                nProcesses.InstallDependency(ProyectInfo, verifyStep.ProductName, Me, True)

                            Else
                                MessageBox.Show("Se requiere que su proyecto tenga las dependencias para poder actualizar.El Actulizador se cerrará por ello, comuniquese para obtenerlos",
                                                MessageTitle.Question, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Me.Close() 'Cierro el Actualizador
                            End If

                        Else
                            Me.WizardPage3.AllowNext = True
                            ' A completed dependency check jumps straight to WizardPage1. Any
                            ' other non-error status only enables Next.
                            If verifyStep.Status = CLS_Process.StatusStepType._Completed Then
                                'Muestro la ultima page del Wizzard
                                Me.CHK_NET_UpdatesWizardControl.SelectedPage = Me.WizardPage1
                            End If
                        End If
                    Else

                        Me.WizardPage3.AllowNext = False
                    End If

                Case "INSTALL_RESULT"
                    bEnableEvents = True
                    ' Messages containing SKIP, and any result after a user abort, are not shown.
                    ' In both cases FinishTask handles navigation instead. The splash is hidden in
                    ' every case.
                    If Not e.Response.StrValue.Contains("SKIP") AndAlso Not _abortProcess Then
                        MessageBox.Show(e.Response.MssgGral, MessageTitle.Warning, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        WizardPage1.AllowCancel = False
                        Me.CHK_NET_UpdatesWizardControl.SelectedPage = CompletionWizardPage1
                    End If
                    LoadingSplash.Hide()

                ' Re-enables Next on WizardPage1 and hides the splash. This gives the user a way
                ' forward without a completed DeleteZip.
                Case "ENABLE_EVENTS"
                    bEnableEvents = True
                    WizardPage1.AllowNext = True
                    LoadingSplash.Hide()

            End Select

        Catch ex As Exception
            MessageBox.Show($"Ha ocurrido el siguiente error réplica de llamada: {ex.Message}", MessageTitle.Warning, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Keeps Installer.doBackup equal to the checkbox. This handler also runs when Load or the
    ''' configuration logic changes Checked.
    ''' </summary>
    Private Sub CheckEdit1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckEdit1.CheckedChanged
        Try
            Installer.doBackup = CheckEdit1.Checked
        Catch ex As Exception
            MessageBox.Show($"Ha ocurrido el siguiente error al verificar {ex.Message}",
                            MessageTitle.Information, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    Private Sub CHK_NET_UpdatesWizardControl_Click(sender As Object, e As EventArgs) Handles CHK_NET_UpdatesWizardControl.Click

    End Sub
End Class


End Namespace

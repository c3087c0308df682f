' A DevExpress wizard that updates a satellite product from oldVersion to SatelliteVersion, moving
' through a welcome page, a verification page, a progress page and a completion page. Committing a
' page starts work on a background thread through the installer's callback object:
' check_Requirements first, then check_StartProgress. The installer reports back through
' CallBackCurrentProcess, which updates the verify and update step tables bound to the grids and
' moves between pages. The shared flags bInProgress, bCanceled, bVerifyComplete and Result decide
' what Cancel does, whether the progress page may be entered and which completion text is shown.
' Load must run first, because it creates the callback, the process helper and the verify table
' that every later handler uses.
Imports System.ComponentModel
Imports System.Net
Imports System.Threading
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_Process
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.ProductsService
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

Namespace Forms
Public Class xCNC280010
#Region "Constructor"
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub
#End Region

#Region "Atributos"
    Private mSatelliteName As String
#End Region

#Region "Propiedades Públicas"
    ''' <summary>
    ''' Must be set before the form loads, since Load builds the title and labels from it and both
    ''' background threads copy it into the installer.
    ''' </summary>
    Public Property SatelliteName() As String
        Get
            Return Me.mSatelliteName
        End Get
        Set(ByVal value As String)
            Me.mSatelliteName = value
        End Set
    End Property

    Private mSatelliteVersion As String
    Public Property SatelliteVersion() As String
        Get
            Return Me.mSatelliteVersion
        End Get
        Set(ByVal value As String)
            Me.mSatelliteVersion = value
        End Set
    End Property

    Private mProyectInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
    Public Property ProyectInfo() As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
        Get
            Return Me.mProyectInfo
        End Get
        Set(ByVal value As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
            Me.mProyectInfo = value
        End Set
    End Property

    Private mOldVersion As String
    ''' <summary>
    ''' The version being replaced; it goes into the header text, the details dialog, the path set
    ''' built in check_StartProgress and the product's Version.
    ''' </summary>
    Public Property oldVersion() As String
        Get
            Return Me.mOldVersion
        End Get
        Set(ByVal value As String)
            Me.mOldVersion = value
        End Set
    End Property

    Private mAutomatic As Boolean
    Public Property Automatic() As Boolean
        Get
            Return Me.mAutomatic
        End Get
        Set(ByVal value As Boolean)
            Me.mAutomatic = value
        End Set
    End Property

    Private mEnableForm As Boolean

    ''' <summary>
    ''' Works with NameForm: when no update is running, Cancel closes NameForm if this is True and
    ''' NameForm is set, and otherwise closes this form.
    ''' </summary>
    Public Property EnableForm() As Boolean
        Get
            Return Me.mEnableForm
        End Get
        Set(ByVal value As Boolean)
            Me.mEnableForm = value
        End Set
    End Property

    Private mNameForm As Form

    Public Property NameForm() As Form
        Get
            Return Me.mNameForm
        End Get
        Set(ByVal value As Form)
            Me.mNameForm = value
        End Set
    End Property

    ''' <summary>
    ''' When True, the backup prompt on the verify page is skipped, and the flag is passed to
    ''' FillDefaultStepsUpdate and to the installer.
    ''' </summary>
    Private mOnlyUpdateDlls As Boolean = False

    Public Property OnlyUpdateDlls() As Boolean
        Get
            Return Me.mOnlyUpdateDlls
        End Get
        Set(ByVal value As Boolean)
            Me.mOnlyUpdateDlls = value
        End Set
    End Property
#End Region

#Region "Propiedades Privadas"
    Private lstProjects As List(Of CLS_SatelliteInstaller.CLS_ProjectInfo) = New List(Of CLS_SatelliteInstaller.CLS_ProjectInfo)

    Private lstProducts As List(Of CLS_SatelliteInstaller.CLS_ProductInfo)

    ''' <summary>
    ''' One installer shared by the UI handlers and both background threads; its CallBack is created
    ''' in Load, so any handler that touches CallBack depends on Load having run.
    ''' </summary>
    Private mInstaller As CLS_SatelliteInstaller = New CLS_SatelliteInstaller
    Private mInstallerProject As CLS_SatelliteInstaller.CLS_ProjectInfo = New CLS_SatelliteInstaller.CLS_ProjectInfo
#End Region

#Region "Propiedades Públicas"
    Public Installdependence As Boolean = False
#End Region

#Region "Metodos Privados"
    ''' <summary>
    ''' Bound to grdVerify; rows are found by step number and updated from verify responses.
    ''' </summary>
    Private dtVerifySteps As DataTable
    ''' <summary>
    ''' Built only when the verify page is committed, after the backup choice is final, so the step
    ''' list matches OnlyUpdateDlls and doBackup.
    ''' </summary>
    Private dtUpdateSteps As DataTable
    ''' <summary>
    ''' Set on the worker thread in check_StartProgress; if it is still Nothing, File.Exists returns
    ''' False and no log is appended to the completion text.
    ''' </summary>
    Private mLogFileName As String
    Private bUpdateStarted As Boolean = False
    Private mProcess As CLS_Process
    Private mWebClient As WebClient
    Private bDownloadStarted As Boolean = False
    Private lstFiles As List(Of String) = New List(Of String)()
    Private nAttempt As Integer = 1
    ''' <summary>
    ''' Becomes True when installComplete is read after the install call, or when notifyStep sees
    ''' DeleteZip reach 100; while False, the completion page shows the canceled or failed text.
    ''' </summary>
    Public Result As Boolean
    Private mInstalacionInfo As CLS_InstalacionInfo
    Private mVersionInfo As String = String.Empty
    Private lstMessages As List(Of String) = New List(Of String)()
    Private mReglas As CLS_ReglaInfo()
    ''' <summary>
    ''' Set when the update thread starts; while True, Cancel asks to abort instead of closing the
    ''' form.
    ''' </summary>
    Private bInProgress As Boolean = False

    ''' <summary>
    ''' Fills the captions and builds the background plumbing before any page can be committed, then
    ''' picks the default for the backup checkbox.
    ''' </summary>
    Private Sub xCNC280010_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            '' Asignar Información del Presente Formulario
            Me.FormNameBarStaticItem.Caption = Me.Name
            Me.wzcUpdate.NextText = af.ev(-1412501326)
            Me.Text = String.Format(af.ev(-1412501370), af.ev(-1412501272), Me.SatelliteName, Me.SatelliteVersion)
            Me.wzcUpdate.Text = Me.wzcUpdate.Text.Replace(af.ev(-1412552010), String.Format(af.ev(-1412501302), Me.SatelliteName, Me.SatelliteVersion, Me.oldVersion))
            ' lblWelcome and lblCompletion hold composite format strings from the designer, so {0}
            ' and {1} take the satellite name and a version here.
            Me.lblWelcome.Text = String.Format(Me.lblWelcome.Text, Me.SatelliteName, Me.mVersionInfo)
            Me.lblCompletion.Text = String.Format(Me.lblCompletion.Text, Me.SatelliteName, Me.SatelliteVersion)
            ' The callback must exist before either background thread starts; every GralCallBack
            ' response is routed to CallBackCurrentProcess.
            Me.mInstaller.CallBack = New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack()

            AddHandler Me.mInstaller.CallBack.GralCallBack, AddressOf Me.CallBackCurrentProcess

            Me.mLoadingSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Waiting_Custom, DevExpress.Utils.HorzAlignment.Default)
            ' Assigned to a shared member before the process helper is created, so the step rows
            ' can later get their status images from this collection.
            CLS_Process.StatusImageCollection = Me.imcStatus
            Me.mProcess = New CLS_Process

            Me.dtVerifySteps = Me.mProcess.FillDefaultStepsVerify()
            Me.grdVerify.DataSource = Me.dtVerifySteps

            ' Backup default from the client configuration: not set means off, once means on, and
            ' daily means on unless the project database's last backup is dated today. Any other
            ' frequency, or no configuration, leaves the checkbox and the installer flag
            ' untouched.
            Dim cfg As CLS_EstuderConfigurationInfo = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig()

            If cfg IsNot Nothing Then
                Select Case cfg.BackupFrecuency
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency._NotSet
                        ' Changing Checked also raises CheckedChanged, which writes the same value
                        ' into mInstaller.doBackup.
                        Me.chkDoBackup.Checked = False
                        Me.mInstaller.doBackup = False
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency._UnaVez
                        Me.chkDoBackup.Checked = True
                        Me.mInstaller.doBackup = True
                    Case CLS_EstuderConfigurationInfo.backupsFrecuency._Diario
                        Dim clsLicenseServiceProxy As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy
                        clsLicenseServiceProxy.LicenseServiceActive()
                        Dim lastBackup = SqlHelper.VerifyLastBackup(clsLicenseServiceProxy.GetProject(CInt(PROCNASA.[GLOBAL].CONFIG.ProjectCode)).EbookDatabase).Date()
                        Dim nowDate = DateTime.Now.Date

                        ' Only the date parts are compared: a backup earlier today gives 0 and no
                        ' backup is made, while one from yesterday gives a nonzero result and a
                        ' backup is made.
                        If Date.Compare(lastBackup, nowDate) = 0 Then
                            Me.chkDoBackup.Checked = False
                            Me.mInstaller.doBackup = False
                        Else
                            Me.chkDoBackup.Checked = True
                            Me.mInstaller.doBackup = True
                        End If
                End Select
            End If

        Catch ex As Exception
            ' A failure here is reported and the form stays open, so later handlers may find the
            ' verify table or the callback missing.
            MessageBox.Show(String.Format(af.ev(-1412500704), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    ''' <summary>
    ''' Leaving the welcome page hands the project info to the installer and runs the requirement
    ''' check on a background thread; results come back through CallBackCurrentProcess, not as a
    ''' return value.
    ''' </summary>
    Private Sub xCNC280010_NextProgress(ByVal sender As Object, ByVal e As EventArgs) Handles wzpWelcome.PageCommit
        Try

            Me.wzcUpdate.NextText = af.ev(-1412544420)
            Me.wzcUpdate.FinishText = af.ev(-1412527194)
            Me.mInstaller.ProyectINFOInstall = Me.ProyectInfo
            mInstaller.CallBack.RunMethod(New Thread(Sub()
                                                         check_Requirements()
                                                     End Sub))

        Catch ex As System.Exception
            MessageBox.Show(String.Format(af.ev(-1412527178), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try

    End Sub

    ''' <summary>
    ''' Leaving the verify page builds the update step table and starts the update on a background
    ''' thread.
    ''' </summary>
    Private Sub xCNC280010_NextStartProgress(ByVal sender As Object, ByVal e As EventArgs) Handles wzpVerify.PageCommit

        Try
            ' The prompt appears only when a backup would actually run and backupSize is at least
            ' 5: a size of 12 asks the user, a size of 3 does not. Answering No turns the backup
            ' off before the step table is built.
            If Me.mInstaller.doBackup AndAlso Not OnlyUpdateDlls AndAlso Me.mInstaller.backupSize >= 5 Then
                If MessageBox.Show(String.Format(af.ev(-1412526829), Me.mInstaller.backupSize), af.ev(-1412532726), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                    Me.mInstaller.doBackup = False
                End If
            End If

            Me.bInProgress = True
            Me.wzcUpdate.NextText = af.ev(-1412526659)
            Me.dtUpdateSteps = Me.mProcess.FillDefaultStepsUpdate(Me.OnlyUpdateDlls, Me.mInstaller.doBackup)
            Me.grdProgress.DataSource = Me.dtUpdateSteps
            ' Next stays disabled until the finish or cancel response re-enables it.
            Me.wzpProgress.AllowNext = False
            mInstaller.CallBack.RunMethod(New Thread(Sub()
                                                         check_StartProgress()
                                                     End Sub))

        Catch ex As Exception
            ' If starting fails, the flags are reset so that Cancel closes the form again and Next
            ' works.
            Me.bInProgress = False
            Me.wzpProgress.AllowNext = True
            MessageBox.Show(ex.Message, af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub xCNC280010_ClickBulletin(ByVal sender As Object, ByVal e As EventArgs) Handles btnBulletin.Click
        Try
            ' bEnableEvents acts as a re-entry guard here; it is also cleared when the install
            ' starts and set again by the finish and cancel responses.
            If Me.bEnableEvents Then
                Me.bEnableEvents = False
                If Not String.IsNullOrEmpty(Me.mInstalacionInfo.URLBoletin) Then
                    System.Diagnostics.Process.Start(Me.mInstalacionInfo.URLBoletin)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(af.ev(-1412500726), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            Me.bEnableEvents = True
        End Try
    End Sub

    Private Sub xCNC280010_ClickVerifyAgain(ByVal sender As Object, ByVal e As EventArgs) Handles btnVerifyAgain.Click
        Try
            ' A new check starts only if no callback thread exists or the last one has ended, so
            ' this button does not start a second check on the shared installer while one is
            ' running.
            If IsNothing(Me.mInstaller.CallBack.ThreadToRun) OrElse Not Me.mInstaller.CallBack.ThreadToRun.IsAlive Then

                Me.mInstaller.CallBack.RunMethod(New Thread(Sub()
                                                                Me.check_Requirements()
                                                            End Sub))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(af.ev(-1412526785), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub xCNC280010_ClickShowDetails(ByVal sender As Object, ByVal e As EventArgs) Handles btnDetails.Click
        Try
            ' Modal dialog showing both versions; Using disposes it once ShowDialog returns.
            Using frmDetails As New xCNC290010
                frmDetails.SatelliteName = Me.SatelliteName
                frmDetails.OldVersion = Me.oldVersion
                frmDetails.NewVersion = Me.SatelliteVersion
                frmDetails.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format(af.ev(-1412500625), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


#End Region

#Region "Metodos Privados TG"
    Private mCallBack As CLS_BackgroundCallBack
    Private mLoadingSplash As CTRL_LoadingSplash
    Private mWaitHandle As ManualResetEventSlim = New ManualResetEventSlim(False)

    ''' <summary>
    ''' Wired to the wizard's Cancel button. e.Cancel is always set so the wizard never closes by
    ''' itself and this handler decides what happens.
    ''' </summary>
    Private Sub xCNC280010_FormClosing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles wzcUpdate.CancelClick
        Try
            e.Cancel = True 'si se cerró deja de ejecutar el thread.
            ' During an update the user must confirm the abort; bCanceled then changes how
            ' notifyStep and the finish response behave, and Cancel is disabled so the abort is
            ' not requested twice.
            If Me.bInProgress Then
                If MessageBox.Show(af.ev(-1412527121), af.ev(-1412527523), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Me.bCanceled = True
                    Me.mInstaller.CallBack.Abort()
                    Me.wzpProgress.AllowCancel = False
                End If
            Else
                If Me.EnableForm AndAlso Me.NameForm IsNot Nothing Then
                    Me.NameForm.Close()
                Else
                    Me.Close()
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(af.ev(-1412527440), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the link clicked in the welcome label through the shell; any failure is ignored.
    ''' </summary>
    Private Sub xCNC280010_OpenLink(ByVal sender As Object, ByVal e As DevExpress.Utils.HyperlinkClickEventArgs) Handles lblWelcome.HyperlinkClick
        Try
            Process.Start(e.Link)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs when the progress page is validated and prepares the completion text. If the update did
    ''' not succeed, the text depends on whether the user canceled.
    ''' </summary>
    Private Sub xCNC280010_CanContinueInstallDependency(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles wzpProgress.PageValidating
        Try
            Me.wzpCompletion.AllowCancel = False
            If Not Me.Result Then
                Dim strFinally As String = String.Empty
                If Me.bCanceled Then
                    strFinally = af.ev(-1412500666)
                Else
                    strFinally = af.ev(-1412500990)
                End If

                Me.lblCompletion.Text = String.Format(strFinally, Me.SatelliteName)
            End If

            ' When the update wrote a log, its lines are joined with the same separator that is
            ' passed as the second argument and appended to the completion text.
            If IO.File.Exists(mLogFileName) Then
                Me.lblCompletion.Text = String.Format(af.ev(-1412526268), Me.lblCompletion.Text, af.ev(-1412557136), String.Join(af.ev(-1412557136), IO.File.ReadAllLines(mLogFileName)))
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Dispatches each background response on StepCustom, a string matched against five cases; a
    ''' response that matches none of them is ignored. Any exception is shown as an error instead of
    ''' reaching the worker.
    ''' </summary>
    Private Sub CallBackCurrentProcess(ByVal sender As Object, ByVal e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case af.ev(-1412536352)
                    Me.bEnableEvents = False
                ' Update step report: the first row whose step column equals the step number gets
                ' the status image, the progress only when it is not negative (so -1 leaves the
                ' bar as it is), and the message only when one is given.
                Case af.ev(-1412562016)
                    If e.Response.Obj IsNot Nothing Then
                        Dim stepInfo As CLS_SatelliteInstaller.StatusStep = TryCast(e.Response.Obj, CLS_SatelliteInstaller.StatusStep)
                        If stepInfo IsNot Nothing Then

                            Dim dr As DataRow
                            Dim rows As DataRow()
                            Dim filter As String = String.Empty

                            filter = String.Format(af.ev(-1412526146), af.ev(-1412553080), CType(stepInfo.CurrentStep, Integer))

                            rows = Me.dtUpdateSteps.Select(filter)

                            If rows IsNot Nothing AndAlso rows.Count > 0 Then
                                dr = rows(0)
                                dr.BeginEdit()
                                dr.Item(af.ev(-1412553145)) = CLS_Process.GetImageFromCollection(stepInfo.Status)

                                If stepInfo.ProgressAmount >= 0 Then
                                    dr.Item(af.ev(-1412552664)) = stepInfo.ProgressAmount
                                End If

                                If stepInfo.Message IsNot Nothing Then
                                    dr.Item(af.ev(-1412553938)) = stepInfo.Message
                                End If

                                dr.EndEdit()

                            End If

                            ' notifyStep runs even when no row matched, so moving between pages
                            ' still works for steps that have no grid row.
                            notifyStep(stepInfo)

                        End If
                    End If

                ' Verify step report: updates the row, then uses the Dependence step to decide
                ' whether Next is allowed.
                Case af.ev(-1412562031)
                    Dim stepInfo As CLS_SatelliteInstaller.StatusVerifyStep = TryCast(e.Response.Obj, CLS_SatelliteInstaller.StatusVerifyStep)

                    If stepInfo IsNot Nothing Then
                        Dim filter As String = String.Empty
                        Dim dr As DataRow
                        Dim rows As DataRow()

                        filter = String.Format(af.ev(-1412526146), af.ev(-1412553080), CType(stepInfo.CurrentStep, Integer))

                        rows = Me.dtVerifySteps.Select(filter)

                        If rows IsNot Nothing AndAlso rows.Count > 0 Then
                            dr = rows(0)
                            dr.BeginEdit()
                            dr.Item(af.ev(-1412553145)) = CLS_Process.GetImageFromCollection(stepInfo.Status)
                            dr.Item(af.ev(-1412553938)) = stepInfo.Message
                            dr.EndEdit()
                        End If

                        ' Only the Dependence result can enable Next; any other verify step
                        ' disables it, so a step reported after Dependence turns Next off again.
                        If stepInfo.CurrentStep = CLS_Process.VerifySteps.Dependence Then
                            If stepInfo.Status = CLS_Process.StatusStepType._Error Then
                                Me.wzpVerify.AllowNext = False
                                If MessageBox.Show(stepInfo.Message, af.ev(-1412552820), MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Windows.Forms.DialogResult.OK Then
                                    ' The product name is the second comma-separated part of the
                                    ' message with its first 33 characters removed and then
                                    ' trimmed. A message with no comma, or a second part shorter
                                    ' than 33 characters, throws, and the outer Catch reports it.
                                    Dim productName = stepInfo.Message.Split(",")(1).Remove(0, 33).Trim
                                    Dim appInstall As New CLS_SatelliteInstaller.CLS_Processes()
                                    ' This form is hidden and passed to InstallDependency, which
                                    ' gets control of the dependency install.
                                    Me.Hide()
                                    appInstall.InstallDependency(Me.ProyectInfo, productName, Me, False)
                                Else
                                    MessageBox.Show(af.ev(-1412526196), af.ev(-1412552820), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Me.Close()
                                End If
                            Else
                                Me.wzpVerify.AllowNext = True
                                If stepInfo.Status = CLS_Process.StatusStepType._Completed Then
                                    ' A completed dependency check moves the wizard straight to
                                    ' the progress page.
                                    Me.wzcUpdate.SelectedPage = Me.wzpProgress
                                End If
                            End If
                        Else
                            Me.wzpVerify.AllowNext = False
                        End If


                    End If

                ' Finish response: events are enabled again and the splash is always hidden.
                ' Unless StrValue contains the marker text or the user canceled, the general
                ' message is shown and the wizard goes to completion with Cancel disabled.
                Case af.ev(-1412562181)
                    Me.bEnableEvents = True
                    If Not e.Response.StrValue.Contains(af.ev(-1412526114)) Then
                        If Not Me.bCanceled Then
                            MessageBox.Show(e.Response.MssgGral, af.ev(-1412561417), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me.wzpProgress.AllowCancel = False
                            Me.wzcUpdate.SelectedPage = Me.wzpCompletion
                        End If
                    End If

                    Me.mLoadingSplash.Hide()
                ' Cancel response: Next is enabled again so the user can leave the progress page.
                Case af.ev(-1412561626)
                    Me.bEnableEvents = True
                    Me.wzpProgress.AllowNext = True
                    Me.mLoadingSplash.Hide()
            End Select

        Catch ex As Exception
            MessageBox.Show(String.Format(af.ev(-1412536792), ex.Message), af.ev(-1412561417), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the background thread. It copies the name and version into the installer before
    ''' verifying and stores VerifyComplete for the page-change guard.
    ''' </summary>
    Private Sub check_Requirements()
        Try
            Me.mInstaller.SatelliteName = Me.SatelliteName
            Me.mInstaller.SatelliteVersion = Me.SatelliteVersion

            Me.mInstaller.VerifyRequirementstInstall()
            Me.bVerifyComplete = Me.mInstaller.VerifyComplete

        Catch ex As Exception
            MessageBox.Show(String.Format(af.ev(-1412527891), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the background thread. It builds the file paths from the name and both versions and
    ''' puts them in CLS_Process.PathFiles before the install begins.
    ''' </summary>
    Private Sub check_StartProgress()
        Try

            Dim paths As New LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_SatelliteInstaller.CLS_Processes.CLS_PathFiles(Me.SatelliteName, oldVersion, SatelliteVersion)

            LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_Process.PathFiles.MainPath = paths.MainPath

            Me.mLogFileName = paths.LogFullFileName
            LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_Process.PathFiles.DownloadFullFolderName = paths.DownloadFullFolderName
            LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_Process.PathFiles.DownloadFullFileName = paths.DownloadFullFileName
            LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_Process.PathFiles.BackupFullFolderName = paths.BackupFullFolderName
            LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_Process.PathFiles.BackupFullFileName = paths.BackupFullFileName


            ' The log folder is the log path up to and including its last separator; if that
            ' separator is at index 6, the first 7 characters are used. The folder is created when
            ' it is missing.
            If Not System.IO.Directory.Exists(paths.LogFullFileName.Substring(0, (paths.LogFullFileName.LastIndexOf(af.ev(-1412554941)) + 1))) Then
                System.IO.Directory.CreateDirectory(paths.LogFullFileName.Substring(0, (paths.LogFullFileName.LastIndexOf(af.ev(-1412554941)) + 1)))
            End If

            ' Set up for an update, not a first install, and the downloaded file is not kept
            ' afterwards.
            Me.mInstaller.KeepDownloadedFile = False
            Me.mInstaller.isInstallProcess = False
            Me.mInstaller.OnlyUpdateDlls = OnlyUpdateDlls
            Dim product As New CLS_SatelliteInstaller.CLS_ProductInfo With {.Name = Me.SatelliteName, .Version = oldVersion, .NewVersion = Me.SatelliteVersion}
            Me.mInstaller.NewInstallSatellites(product)

            ' installComplete is read only after NewInstallSatellites returns, so Result reflects
            ' the whole run.
            Me.Result = Me.mInstaller.installComplete


        Catch ex As Exception
            ' Exceptions become a finish response carrying the message in StrValue, so the UI path
            ' still enables events and hides the splash.
            Me.mInstaller.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = af.ev(-1412562181), .StrValue = ex.Message})
        End Try
    End Sub

    ''' <summary>
    ''' Before the wizard moves to the third page in its Pages collection, an unfinished
    ''' verification needs the user's consent; answering No keeps the current page. Errors are
    ''' ignored.
    ''' </summary>
    Private Sub xCNC280010_ReleaseCurrentProcess(ByVal sender As Object, ByVal e As DevExpress.XtraWizard.WizardPageChangingEventArgs) Handles wzcUpdate.SelectedPageChanging
        Try
            If e.Page.Equals(Me.wzcUpdate.Pages(2)) Then
                If Not Me.bVerifyComplete Then
                    If MessageBox.Show(af.ev(-1412526707), af.ev(-1412532726), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.No Then
                        e.Cancel = True
                    End If
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Set only by a confirmed abort in the Cancel handler and never cleared, so it stays True for
    ''' the life of the form.
    ''' </summary>
    Private bCanceled As Boolean = False
    Private bVerifyComplete As Boolean = False

    ''' <summary>
    ''' Turns update step reports into page changes. A DeleteZip step that completes at 100 marks
    ''' success and opens the completion page, and any error step fires a finish response with the
    ''' step's message.
    ''' </summary>
    Private Sub notifyStep(ByVal e As CLS_SatelliteInstaller.StatusStep)

        Select Case e.Status
            Case CLS_Process.StatusStepType._Completed
                If e.CurrentStep = CLS_Process.StepTypeUpdate.DeleteZip AndAlso e.ProgressAmount = 100 Then

                    Me.wzpProgress.AllowNext = True
                    Me.wzpProgress.AllowCancel = False
                    Me.Result = True
                    Me.wzcUpdate.SelectedPage = Me.wzpCompletion

                End If
            Case CLS_Process.StatusStepType._Error
                Me.mInstaller.CallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = af.ev(-1412562181), .MssgGral = e.Message})
        End Select
        ' After a cancel, a download step is ignored until it reaches 100. Then the wizard goes to
        ' completion if the download finished without success, or if any step's message contains
        ' the marker text. For example, a download at 40 does nothing, while a download at 100
        ' with Result False ends the run.
        If Me.bCanceled Then
            If e.CurrentStep <> CLS_Process.StepTypeUpdate.DownloadSatellite OrElse e.ProgressAmount = 100 Then
                If (Not Me.Result AndAlso e.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite) OrElse (Not String.IsNullOrEmpty(e.Message) AndAlso e.Message.Contains(af.ev(-1412562033))) Then
                    Me.wzpProgress.AllowNext = True
                    Me.wzcUpdate.SelectedPage = Me.wzpCompletion
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the installer flag in step with the checkbox, including the changes Load makes to it.
    ''' </summary>
    Private Sub xCNC280010_ClickCheckEditDoBack(ByVal sender As Object, ByVal e As EventArgs) Handles chkDoBackup.CheckedChanged
        Try
            Me.mInstaller.doBackup = Me.chkDoBackup.Checked
        Catch ex As Exception
            MessageBox.Show(String.Format(af.ev(-1412526553), ex.Message), af.ev(-1412532726), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region
End Class
End Namespace

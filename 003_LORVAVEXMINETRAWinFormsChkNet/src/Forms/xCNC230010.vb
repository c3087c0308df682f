' Drives a project-setup wizard: the user names the project, the project and its databases are
' created, satellite data is loaded, and finally an admin user is created and the client
' configuration is saved. Each wizard page event hands its work to one of the embedded user
' controls, mostly CreateProjectXtraUserControl1, which holds the license and project state the
' later pages read. Most handlers share the bEnableEvents flag, clearing it on entry and restoring
' it in Finally, so one handler cannot start while another is still running. LicenseInfo is read
' when the first page is validated, so the caller should set it before that page is left.
Imports System.ComponentModel
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_ProductsProcess
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls

Namespace Forms
Public Class xCNC230010
    Inherits eBookGeneralRibbonForm
    ''' <summary>
    ''' The form keeps no copy of the license; reads and writes go straight to the create-project
    ''' control.
    ''' </summary>
    Public Property LicenseInfo As CLS_LicenseInfo
        Get
            Return CreateProjectXtraUserControl1.LicenseInfo
        End Get
        Set(value As CLS_LicenseInfo)
            CreateProjectXtraUserControl1.LicenseInfo = value
        End Set
    End Property

    ''' <summary>
    ''' The setter pushes one proxy into both controls, but the getter reads only the create-project
    ''' control's value, which page 6 later copies into the client configuration.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
        Get
            Return CreateProjectXtraUserControl1.LicenseServiceProxy
        End Get
        Set(value As CLS_LicenseServiceProxy)
            CreateProjectXtraUserControl1.LicenseServiceProxy = value
            DownloadSatellitesXtraUserControl1.LicenseServiceProxy = value
        End Set
    End Property

    Private Sub xCNC230010_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        ' bStart is cleared on the first pass, so the logo replacement runs on the first Load
        ' only.
        If bStart Then

            bStart = False

            Me.Cursor = Cursors.WaitCursor

            FormNameBarStaticItem.Caption = Me.Name

            ' If another handler holds bEnableEvents, the initialisation is skipped entirely
            ' rather than queued.
            If bEnableEvents Then
                bEnableEvents = False
                Try

                    SetProgramMessage("Inicializando Ambiente...")

                    'Replace LORVAVEX logos...
                    WelcomeWizardPage1.IntroductionText = WelcomeWizardPage1.IntroductionText.Replace(My.Resources.Resource.LORVAVEX_CHK_Full_file, My.Resources.Resource.WELRAVIA_logo)
                    ' Replace leaves the text unchanged when the resource string is not found.
                    CompletionWizardPage1.FinishText = CompletionWizardPage1.FinishText.Replace(My.Resources.Resource.LORVAVEX_CHK_Full_file, My.Resources.Resource.WELRAVIA_logo)

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                Finally
                    SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after page 1 validated forward, switching the control from showing project info to
    ''' database-creation mode for page 2.
    ''' </summary>
    Private Sub WizardPage1_PageCommit(sender As Object, e As EventArgs) Handles WizardPage1.PageCommit
        CreateProjectXtraUserControl1.ShowProjectInfo = False
        CreateProjectXtraUserControl1.CreateDatabases = True
    End Sub

    Private Sub WizardPage1_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles WizardPage1.PageValidating

        ' Only forward moves are validated; going back always passes.
        If e.Direction = Direction.Forward Then

            If bEnableEvents Then
                bEnableEvents = False
                Try

                    SetProgramMessage("Validando Nombre y Código del Proyecto....")

                    ' The control validates its own text edits, so the values typed on this page
                    ' are copied in first.
                    CreateProjectXtraUserControl1.ProjectNameTextEdit.Text = ProjectNameTextEdit.Text
                    CreateProjectXtraUserControl1.ProjectCodeTextEdit.Text = ProjectCodeTextEdit.Text

                    'The users is valid i can go on.....
                    CreateProjectXtraUserControl1.ValidateProjectNameAndCode()

                    'Her i need to suggest the new database names to use
                    CreateProjectXtraUserControl1.SuggestDatabaseNames(LicenseInfo.SerialKey)

                    ' Validation and name suggestion signal failure by throwing; the Catch turns
                    ' the message into ErrorText and e.Valid False keeps the wizard on this page.
                    ' The control only becomes editable after both calls succeed.
                    CreateProjectXtraUserControl1.ReadOnly = False
                    e.Valid = True

                Catch ex As Exception
                    e.ErrorText = ex.Message
                    e.Valid = False
                Finally
                    SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True
                End Try
            End If
        End If

    End Sub

    ''' <summary>
    ''' The default database is reset only when the user answers Yes; No leaves it untouched.
    ''' </summary>
    Private Sub ClearButton_Click(sender As System.Object, e As System.EventArgs) Handles uiTestButtonSimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Try
                If (MessageBox.Show(String.Format("Sera reinicializada la BD <<{0}>>.", My.Resources.Resource.DefaultDBName), My.Resources.Resource.ConfirmDropDB, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes) Then
                    SetProgramMessage("Limpiando Bases de Datos...")
                    CreateProjectXtraUserControl1.GetNewProjectDefaultDatabase()
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    Private Sub ClearButton_Click_1(sender As System.Object, e As System.EventArgs) Handles ClearButton.Click
        MessageBox.Show("Link LayoutControlItem7.BarVerticalBuilder.Internal.ImageControl", My.Resources.Resource.MessageBoxInformation, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub WizardPage2_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles WizardPage2.PageValidating

        If e.Direction = Direction.Forward Then
            If bEnableEvents Then
                bEnableEvents = False
                Try

                    SetProgramMessage("Inicializando Conexiones al Proyecto....")

                    '-------- DO NOT ALLOW THE USER TO CHANGE ANYTHING, as this is a critical process.
                    WizardPage2.AllowNext = False
                    ' Next, Back and Cancel stay disabled while the project is created and are
                    ' re-enabled in Finally whatever the outcome.
                    WizardPage2.AllowBack = False
                    WizardPage2.AllowCancel = False
                    '----------------------------------------------------------------------------

                    'we validate the information before create the project
                    If CreateProjectXtraUserControl1.ValidateActualConfiguration Then
                        ' If ValidateActualConfiguration returns False, the page is rejected
                        ' without setting ErrorText.
                        SetProgramMessage("Creando Base de Datos del Proyecto....")
                        If (CreateProjectXtraUserControl1.CreateProject()) Then

                            MessageBox.Show(My.Resources.Resource.iCNC230010Success, My.Resources.Resource.MessageBoxInformation, MessageBoxButtons.OK, MessageBoxIcon.Information)

                            ' The download control receives the new project before the products
                            ' table is filled, and its data loads only if UpdateTableProducts
                            ' returns True.
                            DownloadSatellitesXtraUserControl1.Project = CreateProjectXtraUserControl1.ProjectInfo

                            'Create the Products instance in the current project
                            If UpdateTableProducts(CreateProjectXtraUserControl1.ProjectInfo) Then
                                DownloadSatellitesXtraUserControl1.LoadData()
                            End If

                            'svae current dlls
                            LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.CLS_ProductsDLL.SaveCurrentDLLs()

                            ' The current DLLs are saved above, even when the products update
                            ' returned False, before the page is accepted.
                            e.Valid = True
                        Else
                            e.ErrorText = My.Resources.Resource.iCNC230010Error
                            e.Valid = False
                        End If
                    Else
                        e.Valid = False
                    End If

                Catch ex As Exception
                    e.ErrorText = ex.Message
                    e.Valid = False
                Finally

                    WizardPage2.AllowNext = True
                    WizardPage2.AllowBack = True
                    WizardPage2.AllowCancel = True

                    SetProgramMessage(String.Empty)
                    Me.Cursor = Cursors.Default
                    bEnableEvents = True

                End Try
            End If
        End If
    End Sub

    Private Sub CompletionWizardPage_Commit(sender As System.Object, e As System.EventArgs) Handles CompletionWizardPage1.PageCommit
        ' Setting DialogResult on a modally shown form closes it and returns OK to the caller.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub xCNC230010_CancelClick(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles WizardControl.CancelClick
        Close()
    End Sub

    ''' <summary>
    ''' On leaving page 6 the download control reloads its data, then its assemblies and serial
    ''' keys, in that order.
    ''' </summary>
    Private Sub WizardPage5_PageCommit(sender As Object, e As EventArgs) Handles WizardPage6.PageCommit

        DownloadSatellitesXtraUserControl1.LoadData()
        DownloadSatellitesXtraUserControl1.GetActualAssemblies()
        DownloadSatellitesXtraUserControl1.GetActualSerialKeys()

    End Sub

    ''' <summary>
    ''' Unlike the earlier pages this handler does not check the direction, so it also runs when
    ''' moving back. It sets e.Valid only on an exception.
    ''' </summary>
    Private Sub WelcomeWizardPage3_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles WizardPage6.PageValidating

        If bEnableEvents Then
            bEnableEvents = False
            Try

                SetProgramMessage("Configure los privilegios del Super-Usuario del Sistema....")

                'Reset EBOOK Config System
                LORVAVEX.PROCNASA.GLOBAL.CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99(My.Resources.Resource.Password)
                ' The global configuration is replaced with a new instance built from the resource
                ' password and read before the admin user is created.
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.Read()


                'first we validate the information in the fields of this control
                SetProgramMessage("Validando Datos ingresados....")
                ' When the admin-user fields are invalid, user creation is skipped without
                ' rejecting the page, and the client configuration is still updated below.
                If BasicCreateAdminUserUserControl1.ControlConfigurationIsValid Then

                    'Second we create the requested user....
                    SetProgramMessage("Creando usuario...")

                    BasicCreateAdminUserUserControl1.CreateUser()

                End If

                'Update the Welravia configuration project information
                SetProgramMessage("Actualizando Información del proyecto....")

                Dim cCfg As New LORVAVEX.MINETRA.CoreFoundation.Welravia.BusinessLayer.CLS_ClientConfiguration
                ' GetConfig may return Nothing; in that case nothing is saved.
                Dim WelraviaCfg As LORVAVEX.MINETRA.CoreFoundation.Welravia.EntityObjects.CLS_WelraviaConfigurationInfo = cCfg.GetConfig()

                'Update Welravia Config......
                If WelraviaCfg IsNot Nothing Then
                    ' The client name comes from the project name entered on page 1.
                    WelraviaCfg.ClientName = Me.ProjectNameTextEdit.Text

                    'Update the Proxy information with the Lorvavex proxy....
                    If LicenseServiceProxy IsNot Nothing AndAlso LicenseServiceProxy.Proxy IsNot Nothing AndAlso Not String.IsNullOrEmpty(LicenseServiceProxy.Proxy.Address.Host) Then
                        ' Proxy settings are copied only when a proxy exists and its address has a
                        ' non-empty host.
                        WelraviaCfg.ProxyServer = LicenseServiceProxy.Proxy.Address.Host
                        WelraviaCfg.ProxyPort = LicenseServiceProxy.Proxy.Address.Port

                        ' If Credentials is not a NetworkCredential the cast throws, and if it is
                        ' Nothing the reads below throw; either way the Catch rejects the page
                        ' before cCfg.Save runs.
                        Dim credent As System.Net.NetworkCredential = CType(LicenseServiceProxy.Proxy.Credentials, System.Net.NetworkCredential)
                        WelraviaCfg.ProxyDomain = credent.Domain
                        WelraviaCfg.ProxyLogin = credent.UserName
                        WelraviaCfg.ProxyPass = credent.Password

                    End If

                    'Save....
                    cCfg.Save(WelraviaCfg)

                End If

            Catch exp As Exception
                e.ErrorText = exp.Message
                ' The exception message is shown on the page and the wizard stays on it.
                e.Valid = False
            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Only creation mode index 0 offers a SQL Express download; any other selection shows a
    ''' message instead.
    ''' </summary>
    Private Sub ClearButton_Click_2(sender As System.Object, e As System.EventArgs) Handles uiClearButtonSimpleButton.Click

        Try

            If CreateProjectXtraUserControl1.selectiveDatabaseCreation.SelectedIndex = 0 Then
                Dim servername As String = CreateProjectXtraUserControl1.DownLoadSqlExpress()

                ' A blank or Nothing server name leaves the server field unchanged.
                If Not String.IsNullOrWhiteSpace(servername) Then
                    CreateProjectXtraUserControl1.ServerTextEdit.Text = servername
                End If
            Else
                MessageBox.Show("Para instalar la versión desarrolador del Sql Server, por favor comuníquese con el administrador del sistema.")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.Resource.ErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    ''' <summary>
    ''' Lets the create-project control move the wizard forward itself once its action finishes.
    ''' </summary>
    Private Sub CreateProjectXtraUserControl_ActionComplited(sender As Object, e As EventArgs) Handles CreateProjectXtraUserControl1.ActionComplited

        WizardControl.SetNextPage()

    End Sub

    ''' <summary>
    ''' VisibleChanged fires both when the page is shown and when it is hidden, so focus is
    ''' requested in both cases.
    ''' </summary>
    Private Sub WizardPage5_VisibleChanged(sender As Object, e As EventArgs) Handles WizardPage6.VisibleChanged
        BasicCreateAdminUserUserControl1.InitialsTextEdit.Focus()
    End Sub

    ''' <summary>
    ''' Puts the cursor in the project name field when page 1 changes visibility, again on both show
    ''' and hide.
    ''' </summary>
    Private Sub WizardPage2_VisibleChanged(sender As Object, e As EventArgs) Handles WizardPage1.VisibleChanged
        CreateProjectXtraUserControl1.ProjectNameTextEdit.Focus()
    End Sub

End Class
End Namespace

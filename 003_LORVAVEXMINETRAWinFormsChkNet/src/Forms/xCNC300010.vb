' Runs a setup wizard that takes SQL Server connection details, creates the database and records
' the license through a web service, then creates a super user, migrates projects and loads
' product updates. Each long step follows the same pattern. A page's PageValidating starts a
' thread that runs the worker overload of CrearBaseDeDatos or CrearSuperUsuarioProcesar. That
' worker reports progress through FireEvent as PROCESS_START, then PROCESS_COMPLETE, PROCESS_ERROR
' or PROCESS_CANCELED, and finally PROCESS_END. The Function overload of the same name, wired in
' Me_Load, reacts to these steps with the splash, the Next button and page changes. bEnableEvents
' stops handlers from running again while one is busy, and Me_Load must run before any page
' validates.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.GLOBAL

Namespace Forms

Public Class xCNC300010
#Region "Variables Globales"

    ''' <summary>
    ''' Holds the ID returned by SaveRootUser. A value above zero is what lets the environment users
    ''' be created.
    ''' </summary>
    Private _usuario As New CLS_USUARIO
    Dim componentBOLovProjects As New CLS_Project
    ''' <summary>
    ''' Web service proxy used for three calls: saving the connection, saving the license and saving
    ''' the root user.
    ''' </summary>
    Dim componentWS As New DbMinetraWS.Service
    ''' <summary>
    ''' Filled in WizardPage1 validation before the worker thread starts. CrearBaseDeDatos then
    ''' reads it from that thread.
    ''' </summary>
    Private _sqlConnectionInfo As DbMinetraWS.CLS_SQLConnectionInfo
    ''' <summary>
    ''' Copy of LicenseInfo in the web service's own type, filled only after the database is
    ''' created.
    ''' </summary>
    Private _wsLicenseInfo As New DbMinetraWS.CLS_LicenseInfo
    ''' <summary>
    ''' Result of SaveDbMinetraConnection. Only a positive value lets database creation continue.
    ''' </summary>
    Dim _intLicenseKey As Integer = 0
    ''' <summary>
    ''' Built from the trimmed page-1 text boxes. It is passed to CreateDbMinetraDatabase and copied
    ''' into CONFIG_CORP.
    ''' </summary>
    Private _projectInfo As CLS_ProjectInfo

    Private _backgroundCallBack As CLS_BackgroundCallBack
    Private _backgroundCallBack2 As CLS_BackgroundCallBack
    Private _backgroundCallBack3 As CLS_BackgroundCallBack
    ''' <summary>
    ''' Created in Me_Load. Both callback handlers call Show and Hide on it, so it must exist before
    ''' any worker fires.
    ''' </summary>
    Private _loadForm As CTRL_LoadingSplash

    ''' <summary>
    ''' Must be set by the caller before the form loads. Me_Load, both workers and WizardPage8 read
    ''' it.
    ''' </summary>
    Public Property LicenseInfo As CLS_LicenseInfo

    Public Property OpenAdminProjects As Boolean

    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
#End Region

    ''' <summary>
    ''' Wires each callback's GralCallBack to the UI-side Function overload and hands the license
    ''' data to the migration control. bEnableEvents is set back to True in Finally, even after a
    ''' load error.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Try
                FormNameBarStaticItem.Caption = Me.Name

                _backgroundCallBack = New CLS_BackgroundCallBack
                ' The lambda's two parameters select the Function overload of CrearBaseDeDatos,
                ' not the Sub that runs the work.
                AddHandler _backgroundCallBack.GralCallBack, Function(id, ev) Me.CrearBaseDeDatos(id, ev)

                _backgroundCallBack2 = New CLS_BackgroundCallBack
                AddHandler _backgroundCallBack2.GralCallBack, Function(id, ev) Me.CrearSuperUsuarioProcesar(id, ev)

                MigrateProjectsXtraUserControl1.LicenseInfo = Me.LicenseInfo
                MigrateProjectsXtraUserControl1.LicenseServiceProxy = Me.LicenseServiceProxy

                _loadForm = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.LargeRounded, DevExpress.Utils.HorzAlignment.Center)

            Catch ex As Exception
                MessageBox.Show($"Hubo un problema al cargar el formulario. Informa: {ex.Message}", PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' e.Valid stays False on every path, so the wizard never moves on from here directly. It
    ''' advances only when the worker reports PROCESS_COMPLETE and the handler calls SetNextPage.
    ''' </summary>
    Private Sub WizardPage1_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles WizardPage1.PageValidating
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            e.Valid = False

            Try
                _projectInfo = New CLS_ProjectInfo
                With _projectInfo
                    .MinetraServer = TextEditServidor.Text.Trim
                    .MinetraUser = TextEditUsuario.Text.Trim
                    .MinetraPassword = TextEditPassword.Text.Trim
                    .MinetraDatabase = TextEditDatabase.Text.Trim
                End With

                ' Throws on the first empty field. The Catch below shows the message and the
                ' thread is never created.
                ValidarConfiguraciones()

                'Actualizar Cadena de Conexión
                _sqlConnectionInfo = New DbMinetraWS.CLS_SQLConnectionInfo
                With _sqlConnectionInfo
                    .Server = TextEditServidor.Text.Trim
                    .UserName = TextEditUsuario.Text.Trim
                    .Password = TextEditPassword.Text.Trim
                    .Database = TextEditDatabase.Text.Trim
                End With

                ' The thread captures _backgroundCallBack and is handed to RunMethod.
                ' CrearBaseDeDatos then runs off the UI thread and reports back only through
                ' FireEvent.
                Dim thr As New System.Threading.Thread(New System.Threading.ThreadStart(Sub()
                                                                                            Me.CrearBaseDeDatos(_backgroundCallBack)
                                                                                        End Sub))
                _backgroundCallBack.RunMethod(thr)

            Catch ex As Exception
                e.Valid = False
                MessageBox.Show(String.Format("Verifique la información , pruebe con un nombre de instancia. " & vbNewLine & "Informa: {0}", ex.Message), PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.bEnableEvents = True
                SetProgramMessage(String.Empty)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as page 1. If ControlConfigurationIsValid returns False, no thread starts and
    ''' the page stays as it is.
    ''' </summary>
    Private Sub WizardPage4_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles WizardPage4.PageValidating
        If Me.bEnableEvents Then
            Me.bEnableEvents = False
            Try
                e.Valid = False

                If BasicCreateSuperUserUserControl1.ControlConfigurationIsValid() Then
                    Dim thr As New System.Threading.Thread(New System.Threading.ThreadStart(Sub()
                                                                                                Me.CrearSuperUsuarioProcesar(_backgroundCallBack2)
                                                                                            End Sub))
                    _backgroundCallBack2.RunMethod(thr)
                End If
            Catch ex As Exception
                e.Valid = False
                MessageBox.Show(String.Format("Hubo un error al crear el superusuario." & vbNewLine & "Informa: {0}", ex.Message), PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.bEnableEvents = True

            End Try
        End If
    End Sub
    ''' <summary>
    ''' e.Cancel = True stops the wizard's own finish handling. Setting DialogResult then closes the
    ''' form through FormClosing, which allows it only on page index 5, or on index 0 after
    ''' confirmation.
    ''' </summary>
    Private Sub WizardControl1_FinishClick(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WizardControl1.FinishClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Try
                e.Cancel = True

                Me.OpenAdminProjects = CheckEdit1.Checked
                Me.DialogResult = DialogResult.OK

            Catch ex As Exception
                MessageBox.Show(String.Format("Hubo un error al crear el superusuario." & vbNewLine & "Informa: {0}", ex.Message), PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    Private Sub WizardControl1_CancelClick(sender As Object, e As CancelEventArgs) Handles WizardControl1.CancelClick
        If Me.bEnableEvents Then
            Me.bEnableEvents = False

            Try
                ' e.Cancel is set to True for either answer to the question.
                If MessageBox.Show("Desea cerrar el formulario" & Environment.NewLine & "Los datos no serán actualizados", PROJECT_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    e.Cancel = True
                Else
                    e.Cancel = True
                End If

            Catch ex As Exception
                MessageBox.Show($"Hubo un error. Informa: {ex.Message}", PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads the projects to migrate and turns off Cancel on this page, so the migration step
    ''' cannot be left with the Cancel button.
    ''' </summary>
    Private Sub WizardPage7_PageInit(sender As Object, e As EventArgs) Handles WizardPage7.PageInit
        MigrateProjectsXtraUserControl1.LoadProjects()
        WizardPage7.AllowCancel = False
    End Sub

    Private Sub WizardPage7_PageValidating(sender As Object, e As DevExpress.XtraWizard.WizardPageValidatingEventArgs) Handles WizardPage7.PageValidating
        ' A complete migration passes straight away. Otherwise the user must answer Yes to go on
        ' with projects still not loaded.
        If MigrateProjectsXtraUserControl1.Complete Then e.Valid = True : Return

        Dim result = MessageBox.Show("Ha não cargar todos los proyectos , terminará el proceso de carga." & Environment.NewLine & "¿Desea continuar?", PROJECT_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If result = DialogResult.Yes Then
            e.Valid = True
        Else
            e.Valid = False
        End If
    End Sub

    Private Sub WizardPage4_PageInit(sender As Object, e As EventArgs) Handles WizardPage4.PageInit

        BasicCreateSuperUserUserControl1.InitialsTextEdit.Focus()

    End Sub
    Private Sub WizardPage1_PageInit(sender As Object, e As EventArgs) Handles WizardPage1.PageInit

        TextEditServidor.Focus()

    End Sub

    ''' <summary>
    ''' Decides closing by page index. Index 0 asks for confirmation, index 5 closes freely and
    ''' every other index blocks the close. For example, closing while on index 2 sets e.Cancel =
    ''' True and the form stays open.
    ''' </summary>
    Private Sub xCNC300010_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Select Case Me.WizardControl1.SelectedPageIndex
            Case 0
                e.Cancel = CloseThisForm()
            Case 5
                e.Cancel = False
            Case Else
                e.Cancel = True
        End Select
    End Sub

    ''' <summary>
    ''' Returns the value for e.Cancel. Yes gives False, so the form closes. No gives True, so it
    ''' stays open.
    ''' </summary>
    Private Function CloseThisForm() As Boolean
        If MessageBox.Show("Desea cerrar el formulario" & Environment.NewLine & "Los datos no serán actualizados", PROJECT_NAME, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            Return False
        End If
        Return True
    End Function

    Private Sub SimpleButtonAsistente_Click(sender As Object, e As EventArgs) Handles SimpleButtonAsistente.Click
        Me.UpdateProductsXtraUserControl1.OpenAssistantUpdate()
    End Sub
    ''' <summary>
    ''' Checks the fields in the order server, database, password, user. For example, with the
    ''' server filled and the database blank, it focuses TextEditDatabase and throws "Ingrese
    ''' Database". It returns True only when all four fields have text after trimming.
    ''' </summary>
    Private Function ValidarConfiguraciones() As Boolean
        'Verificar Servidor
        If String.IsNullOrEmpty(TextEditServidor.Text.Trim) Then
            TextEditServidor.Focus()
            Throw New Exception("Ingrese Servidor")
        End If
        'Verificar Database
        If String.IsNullOrEmpty(TextEditDatabase.Text.Trim) Then
            TextEditDatabase.Focus()
            Throw New Exception("Ingrese Database")
        End If
        'Verificar Password
        If String.IsNullOrEmpty(TextEditPassword.Text.Trim) Then
            TextEditPassword.Focus()
            Throw New Exception("Ingrese PassWord.")
        End If
        'Verificar Usuario
        If String.IsNullOrEmpty(TextEditUsuario.Text.Trim) Then
            TextEditUsuario.Focus()
            Throw New Exception("Ingrese Usuario")
        End If
        Return True
    End Function
    ''' <summary>
    ''' UI-side reaction to the worker's steps. START turns off events and Next and shows the
    ''' splash. ERROR shows the message, turns Next back on and hides the splash. COMPLETE turns
    ''' Next on and advances the page. END hides the splash and restores events. The worker fires
    ''' COMPLETE before END, so if steps arrive in firing order, bEnableEvents is still False when
    ''' SetNextPage runs.
    ''' </summary>
    Private Function CrearBaseDeDatos(id As Object, ev As CLS_BackgroundResponse) As Boolean
        Try
            Select Case ev.Response.StepCustom
                Case "PROCESS_ERROR"
                    MessageBox.Show(ev.Response.StrValue, PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    WizardPage1.AllowNext = True
                    _loadForm.Hide()
                Case "PROCESS_CANCELED"
                    MessageBox.Show("Proceso cancelado", PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case "PROCESS_START"
                    Me.bEnableEvents = False
                    _loadForm.Show("CARGANDO", "Por Favor espere...")
                    SetProgramMessage("Creando Base de datos...")
                    WizardPage1.AllowNext = False
                Case "PROCESS_END"
                    _loadForm.Hide()
                    Me.bEnableEvents = True
                Case "PROCESS_COMPLETE"
                    WizardPage1.AllowNext = True
                    SetProgramMessage(String.Empty)
                    WizardControl1.SetNextPage()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, PROJECT_NAME)
        End Try
    End Function

    ''' <summary>
    ''' Worker run on the background thread. It stops at the first failing call, so CONFIG_CORP and
    ''' the licenses are written only after the connection is saved and the database is created.
    ''' Every path ends with PROCESS_END from Finally, so the splash is always hidden.
    ''' </summary>
    Private Sub CrearBaseDeDatos(pBackgroundCallBack As CLS_BackgroundCallBack)
        Try
            pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_START"})

            ' A result of zero or less skips all creation and reports the fixed "Falla al Guardar
            ' la Licencia" error.
            _intLicenseKey = componentWS.SaveDbMinetraConnection(LicenseInfo.SerialKey, LicenseInfo.Id, _sqlConnectionInfo)

            If _intLicenseKey > 0 Then
                'Crear Database.
                componentBOLovProjects.CreateDbMinetraDatabase(_projectInfo)

                'Modificar el Archivo Global de Configuraciones.
                CONFIG_CORP.DbMinetraServer = _projectInfo.MinetraServer
                CONFIG_CORP.DbMinetraUser = _projectInfo.MinetraUser
                CONFIG_CORP.DbMinetraPassword = _projectInfo.MinetraPassword
                CONFIG_CORP.DbMinetraDataBase = _projectInfo.MinetraDatabase
                ' Saves the four connection values only after CreateDbMinetraDatabase returned
                ' without throwing.
                CONFIG_CORP.Save()

                With _wsLicenseInfo
                    .ClientId = LicenseInfo.ClientId
                    .SerialKey = LicenseInfo.SerialKey
                    .MaximumProjects = LicenseInfo.MaximumProjects
                    .MaximumUsers = LicenseInfo.MaximumUsers
                    .ExpirationDate = LicenseInfo.ExpirationDate
                End With

                'Actualizar Licencia en la Base de datos.
                componentWS.SaveLicence(_wsLicenseInfo)

                'Actualizar Licencia Local
                Dim _componentLicenses As New CLS_LocalLicense
                ' Stores the same license locally after the remote SaveLicence call has succeeded.
                _componentLicenses.SaveDbMinetraLocal(LicenseInfo)

                pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_COMPLETE"})
            Else
                pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_ERROR", .StrValue = String.Format("Ocurrió ua Falla ,Mensaje [{0}]", "Falla al Guardar la Licencia")})
            End If
        Catch ex As Exception
            ' CancellationPending separates a cancelled run from a real failure, so each one sends
            ' a different step to the handler.
            If pBackgroundCallBack.CancellationPending Then
                pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_CANCELED"})
            Else
                pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_ERROR", .StrValue = String.Format("Ocurrió ua Falla ,Mensaje [{0}]", ex.Message)})
            End If
        Finally
            pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_END"})
        End Try
    End Sub
    ''' <summary>
    ''' Generar Usuario
    ''' </summary>
    Private Function CrearSuperUsuarioProcesar(id As Object, ev As CLS_BackgroundResponse) As Boolean
        ' UI-side reaction for super-user creation. In the ERROR case the splash is not hidden
        ' here, but PROCESS_END, which always follows, hides it and restores events.
        Try
            Select Case ev.Response.StepCustom
                Case "PROCESS_ERROR"
                    MessageBox.Show(ev.Response.StrValue, PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    WizardPage4.AllowNext = True
                Case "PROCESS_CANCELED"
                    MessageBox.Show("Proceso cancelado", PROJECT_NAME, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Case "PROCESS_START"
                    Me.bEnableEvents = False
                    WizardPage4.AllowNext = False
                    _loadForm.Show("CARGANDO", "Creando Usuario...")
                    SetProgramMessage("Creando Usuario.")
                Case "PROCESS_END"
                    _loadForm.Hide()
                    Me.bEnableEvents = True
                Case "PROCESS_COMPLETE"
                    WizardControl1.SetNextPage()
                    SetProgramMessage(String.Empty)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, PROJECT_NAME)
        End Try
    End Function

    ''' <summary>
    ''' Builds the root user from the control's text fields without trimming and saves it through
    ''' the web service. Environment users are created only when the returned ID is positive.
    ''' PROCESS_COMPLETE is fired whether or not that ID is positive, as long as nothing throws.
    ''' </summary>
    Private Sub CrearSuperUsuarioProcesar(pBackgroundCallBack As CLS_BackgroundCallBack)
        Try
            pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_START"})

            'Crear Super Usuario
            Dim userSuperUser = New DbMinetraWS.CLS_SuperUserInfo
            With userSuperUser
                .Initials = BasicCreateSuperUserUserControl1.InitialsTextEdit.Text
                .Name = BasicCreateSuperUserUserControl1.NameTextEdit.Text
                .Password = BasicCreateSuperUserUserControl1.PasswordTextEdit.Text
                .Login = BasicCreateSuperUserUserControl1.UserNameTextEdit.Text
                .Email = BasicCreateSuperUserUserControl1.EmailTextEdit.Text
                .Telefono = BasicCreateSuperUserUserControl1.TelefonoTextEdit.Text
            End With

            ' The ID returned by the service is kept in _usuario.ID and decides whether CreateUser
            ' runs.
            _usuario.ID = componentWS.SaveRootUser(LicenseInfo.SerialKey, userSuperUser)

            If _usuario.ID > 0 Then
                'Crear usuarios en el entorno
                BasicCreateSuperUserUserControl1.License = LicenseInfo.SerialKey
                ' License must be set before CreateUser, which runs on this worker thread.
                BasicCreateSuperUserUserControl1.CreateUser()
            End If

            pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_COMPLETE"})

        Catch ex As Exception
            If pBackgroundCallBack.CancellationPending Then
                pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_CANCELED"})
            Else
                pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_ERROR", .StrValue = String.Format("Ocurrió ua Falla ,Mensaje [{0}]", ex.Message)})
            End If
        Finally
            pBackgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "PROCESS_END"})
        End Try
    End Sub

    ''' <summary>
    ''' Sets CONFIG.LicenseSerial before LoadDataControl, so the update control loads with the
    ''' current license serial.
    ''' </summary>
    Private Sub WizardPage8_PageInit(sender As Object, e As EventArgs) Handles WizardPage8.PageInit
        CONFIG.LicenseSerial = LicenseInfo.SerialKey
        UpdateProductsXtraUserControl1.LoadDataControl()
    End Sub

End Class
End Namespace

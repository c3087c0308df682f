' Lists the projects tied to the assigned license and runs the admin actions on whichever project
' is focused in the grid. Loading fills the grid from LicenseServiceProxy and enables the ribbon
' actions only when AdminMode is set. The actions are: configure with database verification and
' upgrade, read-only view, create, delete, back up, schema update, derive a new project from the
' selected one, and the license dialog. Every handler clears the shared bEnableEvents flag on
' entry and restores it, the cursor and the status message in Finally, so clicks made while an
' action runs are ignored. Database work first fills the shared CONFIG object from the focused
' project, and LoadProjectsControl reloads the grid after changes, so LicenseInfo and
' LicenseServiceProxy must be set before the form is shown.
#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports Statements "

Imports System.IO
Imports System.IO.Path
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess

Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects

Imports DevExpress.XtraBars

#End Region

Namespace Forms

    Partial Public Class xCNC180010
        Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region " Private Members "

        Private m_SubjectText As String = String.Empty
        ''' <summary>
        ''' Created in the Load handler; LoadProjectsControl and every handler that touches project
        ''' databases call it, so it must exist before any ribbon action or grid reload runs.
        ''' </summary>
        Private m_ProjectBL As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        Private m_LicenseBL As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_License

#End Region

#Region " Constructors "

        Public Sub New()

            InitializeComponent()

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Must be assigned before the form loads: its SerialKey selects the projects shown and is
        ''' checked before creating one; when it is Nothing, Load only shows a warning and leaves
        ''' the grid empty.
        ''' </summary>
        Public Property LicenseInfo As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo

        ''' <summary>
        ''' Read once, at load time, to enable the admin ribbon buttons and to offer project
        ''' creation when the grid is empty; changing it later does not update the buttons.
        ''' </summary>
        Public Property AdminMode As Boolean

        ''' <summary>
        ''' Only the configure action uses it, to delete the per-user config file named after this
        ''' login unless the login is adm.
        ''' </summary>
        Public Property UserLogin As String

        ''' <summary>
        ''' The single source for the project list, the create-license check and project deletion,
        ''' and it is handed on to every child dialog this form opens.
        ''' </summary>
        Public Property LicenseServiceProxy As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

#End Region

#Region " Event Handlers "

        ''' <summary>
        ''' bStart makes the body run only on the first Load; the steps are ordered so that the
        ''' business layers exist before the grid is filled, and the grid is filled before the admin
        ''' check reads its row count.
        ''' </summary>
        Private Sub xCNC180010_Load(sender As Object, e As EventArgs) _
            Handles MyBase.Load

            If bStart Then

                bStart = False

                If bEnableEvents Then

                    bEnableEvents = False
                    Me.Cursor = Cursors.WaitCursor

                    FormNameBarStaticItem.Caption = MyBase.Name
                    UserNameBarStaticItem.Caption = String.Empty

                    Try

                        ' The form is shown before the slow steps so that it, and the status
                        ' messages set next, are visible while loading continues.
                        MyBase.Show()
                        MyBase.SetProgramMessage("Cargando interfáz gráfica...")
                        Me.Inicializar_Componentes_Visuales()

                        MyBase.SetProgramMessage("Obteniendo información del sistema...")
                        Me.VersionBarStaticItem.Caption = Me.Obtener_Version_Aplicacion
                        ' Both layers must be created before LoadProjectsControl, which calls
                        ' m_ProjectBL.SerializeProjects; both are created again whenever Load runs
                        ' its body.
                        m_LicenseBL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_License
                        m_ProjectBL = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                        ' A missing license only produces a message; execution continues, so the
                        ' admin check below still runs, finds an empty grid and can offer project
                        ' creation.
                        If Not Me.LicenseInfo Is Nothing Then

                            Call Me.LoadProjectsControl()

                        Else

                            Call MessageBox.Show("Información de Licencia incorrecta o no asignada")

                        End If

                        If AdminMode Then

                            ' Runs after the list is loaded because CheckModeAdmin decides from
                            ' GridView1.RowCount whether to offer a new project.
                            Call Me.CheckModeAdmin()

                        End If

                    Catch ex As Exception
                        MessageBox.Show(String.Format("xCNC180010_Load" & vbCrLf & "{0}", ex.Message))
                    Finally

                        ' Runs on success and on failure, so a failed load does not leave events
                        ' disabled or the wait cursor showing.
                        MyBase.SetProgramMessage(String.Empty)

                        bEnableEvents = True
                        Me.Cursor = Cursors.Default

                    End Try

                End If

            End If

        End Sub

        '' editar
        Private Sub xCNC180010_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles ODConfigurar.ItemClick

            ' Configure action, also reached by double-clicking a grid row. It checks the three
            ' project databases, optionally upgrades them, stores the license on the local server,
            ' rewrites the configuration, clears the user's cached config file and reloads the
            ' grid.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try
                    Dim p_ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                    Dim wFrmProgress As xFrmProgress
                    Dim p_CLS_ProductInfo As LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo
                    Dim p_CLS_ProjectBL As LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                    Dim p_DBVerified As Boolean
                    Dim p_exText As String
                    Dim p_currentRow As Integer

                    ' When no row is focused the cast yields Nothing and the handler does nothing
                    ' beyond restoring state in Finally.
                    p_ProjectInfo = DirectCast(GridView1.GetFocusedRow, CLS_ProjectInfo)

                    If Not p_ProjectInfo Is Nothing Then

                        ' Obtiene los parámetros de configuración para este proyecto
                        CONFIG = m_ProjectBL.GetConnectionStringsObject(p_ProjectInfo)
                        MyBase.SetProgramMessage("Verificando integridad de las Base de Datos del Proyecto...")

                        ' The plain Or evaluates all three connection checks even after one fails;
                        ' any single failure throws, and the outer Catch shows the message.
                        If Not SqlHelper.VerifyDatabaseConnection(CONFIG.PassConnectionString) _
                            Or Not SqlHelper.VerifyDatabaseConnection(CONFIG.EstuderConnectionString) _
                            Or Not SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then

                            Throw New Exception("Las bases de datos del proyecto en curso, se encuentran " & _
                                "dañadas o no se pueden abrir.")

                        End If

                        ' Obtenemos la información del sistema.
                        MyBase.SetProgramMessage("Obteniendo información del producto...")
                        ' The product record is read from the project's Estuder database using the
                        ' connection string just taken from CONFIG.
                        p_CLS_ProductInfo = (New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo With {.ConnectionString = CONFIG.EstuderConnectionString}).GetEntityObject

                        ' Si es de una versión inferior se actualiza; si no, se le pregunta al usuario.
                        If p_CLS_ProductInfo.EstuderVersion < VersionBarStaticItem.Caption OrElse _
                            MessageBox.Show(String.Format("Versión actual {0} es menor a {1}.{2}¿Desea realizar la actualización?", _
                                                      Me.ProductVersion, p_CLS_ProductInfo.EstuderVersion, _
                                                      vbCrLf), "Chk_Net", _
                                                      MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then


                            ' This branch is reached without asking when the stored EstuderVersion
                            ' is lower than the application version in the status bar; otherwise
                            ' the user is asked, and only Yes continues.
                            MyBase.SetProgramMessage("Verificando estructura y versión de Base de Datos...")

                            p_CLS_ProjectBL = New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                            ' The project is stamped with the running application version before
                            ' verification, so the verification works against the version the
                            ' application now reports.
                            p_ProjectInfo.Exe_Version = VersionBarStaticItem.Caption

                            ' The progress form is bound to the ProgressTable of the same
                            ' CLS_Project instance that runs the verification below.
                            wFrmProgress = New xFrmProgress(p_CLS_ProjectBL.ProgressTable)
                            Try

                                wFrmProgress.ProgressBarControl1.Properties.Maximum = 100
                                wFrmProgress.Show(Me)

                                ' Lets the progress form paint before the verification call blocks
                                ' the UI thread.
                                Application.DoEvents()

                                p_exText = String.Empty

                                ' Retries until verification returns True or the user declines.
                                ' For example, if the first attempt throws "timeout", the prompt
                                ' shows "timeout"; Yes runs it again and No leaves the loop with
                                ' p_DBVerified False. A False result without an exception shows
                                ' the text kept from an earlier attempt, or nothing.
                                Do
                                    Try

                                        ' Verificamos, si corresponde, que las bases de datos del proyecto esten actualizadas
                                        p_DBVerified = p_CLS_ProjectBL.VerifyProjectDatabases(p_ProjectInfo)

                                    Catch ex As Exception

                                        p_exText = ex.Message

                                    End Try

                                Loop Until p_DBVerified OrElse MessageBox.Show(String.Format("No se han podido verificar las bases de datos.{0}{0}" & _
                                                                          "{1}{0}{0}¿Desea volver a intentarlo?", _
                                                                          vbCrLf, p_exText), "Chk_Net", MessageBoxButtons.YesNo, _
                                                                      MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes

                                wFrmProgress.Close()

                            Finally
                                ' Disposal sits in Finally so the progress form is released even
                                ' when the loop or a message box throws.
                                wFrmProgress.Dispose()
                            End Try


                        End If

                        MyBase.SetProgramMessage("Obteniendo información de licencia y proyecto...")

                        ' Runs whether or not the upgrade branch was taken or verification
                        ' succeeded.
                        m_ProjectBL.SaveLicenseToLocalServer(p_ProjectInfo, LicenseInfo)

                        MyBase.SetProgramMessage("Obteniendo información de configuración...")

                        ' The schema is loaded and saved, then CONFIG is read again, so later
                        ' users of the shared object see what was just written.
                        CONFIG.LoadXMLSchema()
                        CONFIG.Save()
                        CONFIG.Read()

                        ' Determinamos si hay que re-cargar la info del usuario en esta estación
                        If Not String.IsNullOrEmpty(Me.UserLogin) AndAlso _
                            String.Compare(Me.UserLogin.Trim, "adm", True) <> 0 AndAlso _
                            File.Exists(String.Format("CheckNet.{0}.config", UserLogin)) Then

                            ' The file name is relative, so it resolves against the current
                            ' working directory. For login user1 it removes CheckNet.user1.config;
                            ' the login adm (trimmed, any case) and an empty login leave files
                            ' untouched.
                            File.Delete(String.Format("CheckNet.{0}.config", UserLogin))

                        End If

                        ' The focused row handle is captured before reloading. MoveBy then shifts
                        ' focus by that many rows from the reloaded grid's focused row, so if the
                        ' reload focuses the first row, handle 3 brings focus back to the fourth
                        ' row.
                        p_currentRow = Me.GridView1.GetRowHandle(Me.GridView1.GetFocusedDataSourceRowIndex)
                        Call Me.LoadProjectsControl()
                        Me.GridView1.MoveBy(p_currentRow)

                        MessageBox.Show("La Información de configuración ha sido actualizada." & vbCrLf &
                                        "Por favor vuelva a conectarse!",
                                        "Configuración",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information)

                    End If

                Catch ex As Exception

                    ' Exceptions whose messages contain known fragments are replaced by Spanish
                    ' explanations; any other message is shown unchanged.
                    Dim p_ExceptionText As String

                    Select Case True

                        Case ex.Message.Contains("Length cannot be less than zero")

                            p_ExceptionText = String.Format("La ubicación de los archivos de las base ")

                        Case ex.Message.Contains("No puede leer el registro desde el proveedor de origen de datos")

                            p_ExceptionText = String.Concat(
                                String.Format("Lo motivos de esta excepción pueden ser varios.{0}", System.Environment.NewLine) & _
                                String.Format("     -El servidor de la base de datos esta mal configurado;{0}" & _
                                              "        la solución es tan simple como reiniciar el servicio de SQL server.{0}", System.Environment.NewLine), _
                                String.Format("     -Esta realizando movimientos muy rápidamente en el sistema.{0}", System.Environment.NewLine))

                        Case ex.Message.Contains("String or binary data would be truncated")

                            p_ExceptionText = String.Format("El proyecto fue creado con una versión superior a la que usted tiene ")
                        Case Else
                            p_ExceptionText = ex.Message

                    End Select

                    ' Every failure in this action, including a failed verification or license
                    ' save, ends here with an information box, and Finally still restores the
                    ' event flag and cursor.
                    System.Windows.Forms.MessageBox.Show(
                        String.Format(p_ExceptionText),
                        "Configuración",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)


                Finally
                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End Sub

        Private Sub xCNC180010_BeforeShowingContextMenu(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles ODVerConfiguracion.ItemClick

            ' Opens the project's configuration dialog in read-only mode; Using disposes the
            ' dialog after it closes, and nothing is reloaded afterwards.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    Dim p_ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                    p_ProjectInfo = DirectCast(GridView1.GetFocusedRow, CLS_ProjectInfo)

                    If Not p_ProjectInfo Is Nothing Then

                        ' Mostramos las opciones de configuración para este proyecto.
                        Using p_Form As New xCNC190010 With {.ProjectInfo = p_ProjectInfo,
                                                             .ReadOnly = True,
                                                             .LicenseServiceProxy = Me.LicenseServiceProxy}
                            p_Form.ShowDialog(Me)
                        End Using

                    End If

                Catch ex As Exception

                    MessageBox.Show(String.Format("Error al obtener la información del proyecto:" & vbCrLf & vbCrLf &
                                                   "{0}", ex.Message))

                Finally

                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If


        End Sub

        Private Sub xCNC180010_ItemClick_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles ODCrearNueva.ItemClick

            ' Create action: the license service must allow a new project for this serial key
            ' before the creation dialog opens.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    ' Confirmamos la licencia para crear un nuevo proyecto.
                    If Me.LicenseServiceProxy.CanCreateNewProject(LicenseInfo.SerialKey) Then


                        ' The dialog is modal and its result is ignored; the grid is reloaded
                        ' whatever the user did.
                        With New xCNC230010
                            .LicenseInfo = LicenseInfo
                            .LicenseServiceProxy = Me.LicenseServiceProxy
                            .ShowDialog(Me)
                        End With

                        ' Obtenemos la información de los proyectos.
                        LoadProjectsControl()
                        ' Focus moves to the last row after the reload.
                        Me.GridView1.MoveLast()

                    Else

                        MessageBox.Show("No tiene licencia para crear un nuevo proyecto, " &
                                        "por favor contacte con el proveedor.")

                    End If

                Catch ex As Exception

                    MessageBox.Show(String.Format("Error al obtener la información del proyecto:" & vbCrLf & vbCrLf &
                                                       "{0}", ex.Message))

                Finally

                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End Sub

        Private Sub ODEliminarDatabases_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles ODRealizarBackup.ItemClick

            ' Although it is wired to ODRealizarBackup, this handler deletes the focused project
            ' after a Yes confirmation; a backup is attempted first.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    Dim p_ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                    p_ProjectInfo = DirectCast(GridView1.GetFocusedRow, CLS_ProjectInfo)

                    If Not p_ProjectInfo Is Nothing Then

                        If MessageBox.Show(String.Format("Desea eliminar a {0}?.{1}{1}" &
                                                "Una vez borrado ya no puede recuperar el proyecto.",
                                                p_ProjectInfo.ConfigurationName, vbCrLf), "Administración de Proyectos", MessageBoxButtons.YesNo,
                            MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                            ' Any backup failure is swallowed, so deletion proceeds even when no
                            ' backup was made.
                            Try
                                MyBase.SetProgramMessage("Verificando la conexión con el proyecto...")

                                ' Realizamos un backup solo por seguridad
                                m_ProjectBL.BackupProject(
                                    p_ProjectInfo.PasswordServer, p_ProjectInfo.PasswordUser, p_ProjectInfo.PasswordPassword,
                                    p_ProjectInfo.EbookDatabase, p_ProjectInfo.PasswordDatabase, p_ProjectInfo.EstuderDatabase)

                            Catch
                                ' No se pudo, pero no nos preocupamos por ello.
                            End Try

                            MyBase.SetProgramMessage("Eliminando proyecto y bases de datos...")

                            ' Deletion goes through the license service; when it returns False,
                            ' the grid is not reloaded and no message is shown.
                            If LicenseServiceProxy.DeleteProject(p_ProjectInfo) Then

                                ' Obtenemos la información de los proyectos.
                                Dim p_currentRow As Integer
                                ' Same focus-restoring pattern as the configure action: the handle
                                ' is remembered, the list is reloaded and focus is moved by that
                                ' many rows.
                                p_currentRow = Me.GridView1.GetRowHandle(Me.GridView1.GetFocusedDataSourceRowIndex)
                                LoadProjectsControl()
                                Me.GridView1.MoveBy(p_currentRow)

                                MessageBox.Show("Información de Proyecto borrada satisfactoriamente.",
                                                "Adm",
                                                MessageBoxButtons.OK,
                                                MessageBoxIcon.Information)

                            End If

                        End If

                    End If

                Catch ex As Exception

                    MessageBox.Show(String.Format("Error al obtener la información del proyecto: " & vbCrLf & vbCrLf &
                                                     "{0}", ex.Message))

                Finally

                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End Sub

        ' Realizar backup
        Private Sub xCNC180010_BeforeShowingContextMenu_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles BarButtonItem4.ItemClick

            ' Backup action: it requires a focused project and a Yes answer, then checks
            ' connectivity, loads CONFIG for that project, asks the business layer whether a
            ' backup is possible, and backs up.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    Dim p_ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                    p_ProjectInfo = DirectCast(GridView1.GetFocusedRow, CLS_ProjectInfo)

                    If Not p_ProjectInfo Is Nothing AndAlso
                        MessageBox.Show(String.Format("Se realizará el backup del proyecto {0}.{1}{1}" &
                                                "¿Desea continuar?",
                                                p_ProjectInfo.ConfigurationName, vbCrLf), "Administración de Proyectos", MessageBoxButtons.YesNo,
                            MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                        Try
                            MyBase.SetProgramMessage("Verificando la conexión con el proyecto...")
                            m_ProjectBL.VerifyConnectionToProjectDatabases(p_ProjectInfo)
                        Catch ex As Exception
                            ' Exit Sub inside the outer Try still runs the outer Finally, so the
                            ' event flag and cursor are restored on this early return.
                            MessageBox.Show("No se puede conectar con las bases de datos del siguiente proyecto." & vbCrLf & _
                                "Por favor contacte con el administrador del sistema, para que sean reconfiguradas " & _
                                "correctamente las bases de datos.")
                            Exit Sub
                        End Try

                        ' Cargamos el objeto de configuración de proyecto.
                        CONFIG = m_ProjectBL.GetConnectionStringsObject(p_ProjectInfo)

                        ' When BackupCanBeDone returns False, the handler ends silently with no
                        ' backup and no message.
                        If m_ProjectBL.BackupCanBeDone(
                            p_ProjectInfo.PasswordServer, p_ProjectInfo.PasswordUser, p_ProjectInfo.PasswordPassword,
                            p_ProjectInfo.EbookDatabase, p_ProjectInfo.PasswordDatabase, p_ProjectInfo.EstuderDatabase) Then

                            MyBase.SetProgramMessage("Verificando la conexión con el proyecto...")
                            ' This overload takes the CONFIG object loaded just above, not the
                            ' individual server and database fields passed to the check.
                            m_ProjectBL.BackupProject(CONFIG)

                            MessageBox.Show("Backup realizado exitosamente en el Proyecto en Curso.",
                                                      "Adm",
                                                      MessageBoxButtons.OK,
                                                      MessageBoxIcon.Information)

                        End If

                    End If

                Catch ex As Exception

                    MessageBox.Show(String.Format("Error al obtener la información del proyecto: {0}",
                                                      ex.Message))

                Finally

                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End Sub

        ''Actualizar DB del Proyecto

        Private Sub xCNC180010_ItemClick_2(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles BarButtonItem3.ItemClick

            ' Schema update action: after a connection check and a version gate, CONFIG is
            ' prepared and a modal dialog receives the project and the service proxy.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    Dim p_ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                    p_ProjectInfo = DirectCast(GridView1.GetFocusedRow, CLS_ProjectInfo)

                    If Not p_ProjectInfo Is Nothing Then

                        Try
                            MyBase.SetProgramMessage("Verificando la conexión con el proyecto...")
                            m_ProjectBL.VerifyConnectionToProjectDatabases(p_ProjectInfo)

                        Catch ex As Exception
                            MessageBox.Show(String.Format("No se puede conectar con las bases de datos del siguiente proyecto: " & vbCrLf & _
                                "{0}." & vbCrLf & _
                                "Por favor contacte con el administrador del sistema, para que sean reconfiguradas el proyecto",
                                p_ProjectInfo.ConfigurationName))
                            ' Like the backup action, this early return still passes through the
                            ' outer Finally.
                            Exit Sub

                        End Try

                        ' Confirmamos si el proyecto fue creado en una versión anterior.

                        'message fuera de la versión
                        If New Version(p_ProjectInfo.Exe_Version) < New Version("5.2.2.5") AndAlso
                            String.Compare("5.2.2.5", p_ProjectInfo.Exe_Version, True) > 0 Then
                            MessageBox.Show(
                                String.Format("No se puede actualizar este proyecto, usted tiene instalado una versión " &
                                              "inferior al último release publicado ({0}).", "5.2.2.5"),
                                "Administración de Proyectos",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Exclamation)

                            Exit Sub
                        End If

                        ' An existing CONFIG is reused whenever it already holds a system
                        ' connection string; only otherwise is it built from the focused project.
                        If CONFIG Is Nothing OrElse String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then

                            ' Cargamos el objeto de configuración de proyecto.
                            CONFIG = m_ProjectBL.GetConnectionStringsObject(p_ProjectInfo)

                        End If

                        ' Obtenemos los datos del nuevo esquema.
                        CONFIG.LoadXMLSchema()
                        ' The new schema is saved before the dialog opens; unlike the configure
                        ' action, CONFIG is not read back here.
                        CONFIG.Save()

                        ' Mostramos Wellcome Page.
                        Using f As New xCNC100014
                            ' The dialog is modal and disposed by Using; the grid is not reloaded
                            ' afterwards.
                            f.Project = p_ProjectInfo
                            f.LicenseServiceProxy = Me.LicenseServiceProxy
                            f.ShowDialog()
                        End Using

                    End If

                Catch ex As Exception

                    MessageBox.Show(String.Format("Error intentado actualizar el proyecto." & vbCrLf & vbCrLf & "{0}",
                                                   ex.Message))

                Finally

                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End Sub

        Private Sub xCNC180010_Load_1(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles ODEliminarDatabases.ItemClick

            ' Although it is wired to ODEliminarDatabases, this handler asks to update the focused
            ' project and, when the license allows a new project, opens a creation dialog seeded
            ' with that project as its source.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    Dim p_ProjectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                    p_ProjectInfo = DirectCast(GridView1.GetFocusedRow, CLS_ProjectInfo)

                    If Not p_ProjectInfo Is Nothing Then
                        ' Preguntamos si desea actualizar a este proyecto.
                        If MessageBox.Show(String.Format("Se actualizará el proyecto {0}" & vbCrLf & vbCrLf &
                                                "¿Esta seguro de querer actualizarlo?",
                                                p_ProjectInfo.ConfigurationName), "Chk_Net", MessageBoxButtons.YesNo,
                            MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                            If Me.LicenseServiceProxy.CanCreateNewProject(LicenseInfo.SerialKey) Then

                                Using p_Form As New xCNC210010 With {.LicenseInfo = LicenseInfo,
                                                                     .SourceProjectInfo = p_ProjectInfo,
                                                                     .LicenseServiceProxy = Me.LicenseServiceProxy}

                                    ' Both preparation calls run before the dialog is shown.
                                    p_Form.GetNewProjectDefaultDatabase()
                                    p_Form.SuggestDatabaseNames()

                                    ' Mostramos el diálogo de creación.
                                    If p_Form.ShowDialog(Me) = DialogResult.OK Then
                                        ' Obtenemos la información de los proyectos.
                                        LoadProjectsControl()
                                    End If

                                End Using

                            Else

                                MessageBox.Show("No tiene licencia para crear un nuevo proyecto, " &
                                                "por favor contacte con el proveedor.")
                            End If

                        End If

                    End If

                Catch ex As Exception

                    MessageBox.Show(String.Format("Error intentado crear un nuevo proyecto." & vbCrLf & vbCrLf & "{0}",
                                                   ex.Message))

                Finally

                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End Sub

        Private Sub xCNC180010_BeforeShowingContextMenu_2(sender As Object, e As EventArgs) _
            Handles GridView1.DoubleClick

            ' Double-clicking a row goes through the configure button, so the same event guard
            ' applies; while another action runs, the double-click is ignored.
            ODConfigurar.PerformClick()

        End Sub

        Private Sub xCNC180010_ItemClick_4(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) _
            Handles ODActualizarDB.ItemClick

            ' License action: it opens the license dialog modally, then always reloads the
            ' projects and focuses the last row, since the license change may alter which projects
            ' are listed.
            If bEnableEvents Then

                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor

                Try

                    ' Abrimos el formulario de Licencias
                    Using xCNC As New xCNC260010 With {.LicenseServiceProxy = Me.LicenseServiceProxy,
                                                        .LicenseInfo = Me.LicenseInfo}
                        xCNC.ShowDialog()
                    End Using

                    ' Obtenemos la información de los proyectos.
                    LoadProjectsControl()
                    Me.GridView1.MoveLast()

                Catch ex As Exception

                    MessageBox.Show(String.Format("Error al obtener la información de la licencia: {0}",
                                                      ex.Message))

                Finally

                    ' Habilitamos los eventos y cursor de la aplicación.
                    MyBase.SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default

                End Try

            End If

        End Sub

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' The fixed application version. It appears in the status bar, is stamped onto projects
        ''' during configuration and is compared with stored product versions; it is the same
        ''' literal the update action uses as its minimum.
        ''' </summary>
        Private Function Obtener_Version_Aplicacion() As String

            Return "5.2.2.5"

        End Function

        ' Carga de los proyectos generales
        Private Function LoadProjectsControl() As Boolean

            ' Returns True only when fetching and binding succeed; any error, including a Nothing
            ' LicenseInfo, is shown in a message box and False is returned. A Nothing list clears
            ' the grid, and serialization is skipped when the list is Nothing or empty.
            Dim finalResult As Boolean

            Try

                MyBase.SetProgramMessage("Obteniendo información del proyecto y la licencia...")

                Dim projectList As List(Of CLS_ProjectInfo) = Me.LicenseServiceProxy.GetProjects(LicenseInfo.SerialKey)
                Me.GridControl1.DataSource = projectList
                Me.GridView1.BestFitColumns()

                MyBase.SetProgramMessage("Actualizando información de proyectos disponibles...")
                If Not projectList Is Nothing AndAlso projectList.Count > 0 Then
                    m_ProjectBL.SerializeProjects(projectList)
                End If

                finalResult = True

            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

            Return finalResult

        End Function

        ''' <summary>
        ''' Enables or disables each admin ribbon button from AdminMode; Load calls it once, so
        ''' AdminMode must be set before the form loads.
        ''' </summary>
        Private Function Inicializar_Componentes_Visuales() As Boolean

            ' Agregar
            Me.ODCrearNueva.Enabled = (Me.AdminMode)
            'Realizar Backup
            Me.ODRealizarBackup.Enabled = Me.AdminMode
            'Elimminar
            Me.ODEliminarDatabases.Enabled = Me.AdminMode
            'Saber mas
            Me.BarButtonItem4.Enabled = Me.AdminMode
            'Acerca de
            Me.BarButtonItem3.Enabled = Me.AdminMode
            ' Actualizar
            Me.ODActualizarDB.Enabled = Me.AdminMode
            ' Ver Configuracion
            Me.ODVerConfiguracion.Enabled = Me.AdminMode


        End Function

        Private Sub CheckModeAdmin()

            ' Offered only when the grid has no rows. The creation form opens non-modally here, so
            ' this method does not reload the grid afterwards, unlike the create action.
            If Me.GridView1.RowCount <= 0 AndAlso _
                MessageBox.Show("¿Desea crear un nuevo proyecto en esta estación?",
                                "Chk_Net",
                                MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                With New xCNC230010
                    .LicenseInfo = LicenseInfo
                    .LicenseServiceProxy = Me.LicenseServiceProxy
                    .Show(Me)
                End With

            End If

        End Sub

#End Region

    End Class

End Namespace

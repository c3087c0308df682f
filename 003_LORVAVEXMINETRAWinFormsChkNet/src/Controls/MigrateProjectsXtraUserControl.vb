' Lets a user pick projects fetched from a license service for one license serial and migrate the
' checked ones, in two background passes, into a central database. LoadProjects fills dtProjects
' from the service, locks the rows found in the locally deserialized project list, and binds the
' table to the grid. The first pass, started by SimpleButton1, connects to each checked project's
' own server and compares its groups, puestos and users with central tables fetched at the start
' of the run. It then queues the project, its unmatched rows and its licensed products in the
' dtTmp tables. When that pass ends, its callback starts the second pass, which writes the queued
' rows centrally in a fixed order and stores the returned ids back into the same tables. Each job
' reports through CLS_BackgroundCallBack events, and the matching GralCallBack handler switches on
' StepCustom to drive the splashes, the buttons and the grid status cells.
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL
Imports Funciones = LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.Funciones

Namespace Controls
Public Class MigrateProjectsXtraUserControl

#Region "Colecciones privadas"
    ''' <summary>
    ''' The three background callbacks each run one job: loading the project list, the first pass
    ''' that reads every project's own database, and the second pass that writes to the central
    ''' database. The Load handler wires each GralCallBack event to its own handler, so a FireEvent
    ''' on one of them only reaches that handler.
    ''' </summary>
    Private LoadingSplashBackground As CLS_BackgroundCallBack
    Private LoadingImportBackground As CLS_BackgroundCallBack
    Private LoadingRelationsBackground As CLS_BackgroundCallBack
    ''' <summary>
    ''' LoadingImport and LoadingRelationsSplash are created as Progress splashes and get a
    ''' percentage and a description on each status event. LoadingProjects is a Normal splash that
    ''' is only shown and hidden while the list loads.
    ''' </summary>
    Private LoadingImport As CTRL_LoadingSplash
    Private LoadingRelationsSplash As CTRL_LoadingSplash
    Private LoadingProjects As CTRL_LoadingSplash
    ''' <summary>
    ''' dsProjects ends up holding dtProjects and dtTmpProducts. Load adds them only after
    ''' SetColumnToDataTableProducts and SetColumnToDataTableCollectionProjects have replaced the
    ''' instances created on these declaration lines.
    ''' </summary>
    Private dsProjects As New DataSet(NameOf(dsProjects))
    Private dtTmpProducts As New DataTable(NameOf(dtTmpProducts))
    ''' <summary>
    ''' _projectProducts holds the licensed products of the project the first pass is handling now.
    ''' It is overwritten for each project, and LoadingImportProject_Producto matches satellites
    ''' against it by Name.
    ''' </summary>
    Private _projectProducts As List(Of CLS_ProductoSatelliteInfo)
    ''' <summary>
    ''' _projects is the list the license service returned for the serial. ClearObjectSearch empties
    ''' it in place before each reload, and the success handler turns it into grid rows.
    ''' </summary>
    Private _projects As List(Of CLS_ProjectInfo)
    ''' <summary>
    ''' _projectsDeserialized is read only by MarkMigratedProjects. It is reloaded on every list
    ''' load from _projectBAL.DeserializeProjects.
    ''' </summary>
    Private _projectsDeserialized As List(Of CLS_ProjectInfo)
    Private _projectBAL As New CLS_Project
    ''' <summary>
    ''' dtTmpProjects is created at the first selected project of each run as a clone of dtProjects,
    ''' so it has the same columns and the primary key on Id. It holds the projects queued for the
    ''' second pass, which writes ProjectIdMinetra into its rows.
    ''' </summary>
    Private dtTmpProjects As DataTable
    Private dtProjects As New DataTable(NameOf(dtProjects))
    ''' <summary>
    ''' Groups, puestos and users each keep three tables. The SegDbMinetra table is the central list
    ''' fetched at the start of each first pass. The Local table collects remote rows that matched
    ''' nothing and numbers them through IdLocal, and only these are saved by the second pass. The
    ''' plain table collects matched rows, marked as reference, together with the remote row that
    ''' matched them.
    ''' </summary>
    Private dtTmpUsersLocal As New DataTable
    Private dtTmpUsers As New DataTable
    Private dtTmpUsersSegDbMinetra As DataTable
    Private dtTmpGroupsLocal As New DataTable
    Private dtTmpGroups As New DataTable
    Private dtTmpGroupsSegDbMinetra As New DataTable
    Private dtTmpPuestosLocal As New DataTable
    Private dtTmpPuestos As New DataTable
    Private dtTmpPuestosSegDbMinetra As New DataTable
    ''' <summary>
    ''' dtTmpSegRelationsUsers gathers the relation rows read from every project's connection, each
    ''' stamped with ProjectId and ProjectName. For each new user, the second pass picks one row
    ''' from it by IdMinetra and ProjectId and passes that row to ImportToDbMinetra.
    ''' </summary>
    Private dtTmpSegRelationsUsers As New DataTable
    ''' <summary>
    ''' Each first flag stays True until the first non-empty table of its kind arrives in a run. At
    ''' that point the run table is replaced by an empty clone of that table's schema and the flag
    ''' turns False. Both ClearObjects and ClearObjectSearch set the flags back to True.
    ''' </summary>
    Private firstGroups As Boolean = True
    Private firstUsers As Boolean = True
    Private firstPuestos As Boolean = True
    Private firstRelationsUsers As Boolean = True
    Private firstProjects As Boolean = True
    ''' <summary>
    ''' ProjectName, ProjectId and LicenseSerial are set for each selected project in the first
    ''' pass. The import helpers read them to stamp the remote rows. After the pass they still hold
    ''' the values of the last project reached.
    ''' </summary>
    Private ProjectName As String
    Private ProjectId As String
    Private LicenseSerial As String
    ''' <summary>
    ''' ProjectInfo holds the entity of the project the second pass is writing. It is rebuilt from
    ''' each queued row.
    ''' </summary>
    Private ProjectInfo As CLS_ProjectInfo
    ''' <summary>
    ''' ProjectsCount is the divisor for both progress bars and the total shown in their
    ''' descriptions. SimpleButton1 sets it and LoadingImportProject sets it again to the number of
    ''' Migrate=true rows. LoadingRelations later sets it to the number of queued rows.
    ''' </summary>
    Private ProjectsCount As Integer
    Private _productsLicense As List(Of CLS_ProductoSatelliteInfo) = New List(Of CLS_ProductoSatelliteInfo)
    ''' <summary>
    ''' The owner must set LicenseServiceProxy and LicenseInfo before LoadProjects runs. The load
    ''' thread calls GetProjects with LicenseInfo.SerialKey, and the second pass's completion
    ''' handler reads that serial again.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
    Public Property LicenseInfo As CLS_LicenseInfo
    ''' <summary>
    ''' Complete becomes True only in the second pass's completion handler, after the project list
    ''' has been serialized again. Nothing in this class sets it back to False.
    ''' </summary>
    Public Property Complete As Boolean = False
    ''' <summary>
    ''' These counters number new groups, puestos and users across all projects of one run.
    ''' ClearObjects resets them at the start of each first pass, so IdLocal values are unique
    ''' within one run only. ClearObjectSearch does not reset them.
    ''' </summary>
    Private groupIndex As Integer = 0
    Private puestoIndex As Integer = 0
    Private userIndex As Integer = 0

#End Region

#Region "Load"

    ''' <summary>
    ''' Builds every helper once per control. The two SetColumnTo calls replace the table fields, so
    ''' they must run before the tables are added to dsProjects. Otherwise the dataset would hold
    ''' instances the rest of the code no longer uses. Any exception here is only shown in a message
    ''' box.
    ''' </summary>
    Private Sub MigrateProjectsXtraUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.LoadingSplashBackground = New CLS_BackgroundCallBack
            AddHandler LoadingSplashBackground.GralCallBack, AddressOf LoadingSplashBackground_GralCallBack
            Me.LoadingImportBackground = New CLS_BackgroundCallBack
            AddHandler LoadingImportBackground.GralCallBack, AddressOf LoadingImportProject_GralCallBack
            Me.LoadingRelationsBackground = New CLS_BackgroundCallBack
            AddHandler LoadingRelationsBackground.GralCallBack, AddressOf LoadingRelations_GralCallBack
            Me.LoadingImport = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Progress, DevExpress.Utils.HorzAlignment.Center)
            Me.LoadingProjects = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Normal, DevExpress.Utils.HorzAlignment.Center)
            Me.LoadingRelationsSplash = New CTRL_LoadingSplash(Me, CTRL_LoadingSplash.eLoadingType.Progress, DevExpress.Utils.HorzAlignment.Center)
            SetColumnToDataTableProducts()
            SetColumnToDataTableCollectionProjects()
            Me.dsProjects.Tables.Add(Me.dtProjects)
            Me.dsProjects.Tables.Add(Me.dtTmpProducts)
            ' GridColumn7 and GridColumn2 are the columns whose fields UpdateControl_StatusRow
            ' fills with Funciones.StatusProcess values. Project-step events go to GridColumn7 and
            ' product-step events go to GridColumn2, and both get the status image editor.
            Me.GridColumn7.ColumnEdit = Funciones.GetStatusRepositoryItemImageComboBox(False)
            Me.GridColumn2.ColumnEdit = Funciones.GetStatusRepositoryItemImageComboBox(False)
        Catch ex As Exception
            MessageBox.Show(Format(My.Resources.Text_ErrorLoadData, ex.Message))
        End Try
    End Sub

#End Region

#Region "SimpleButton"
    ''' <summary>
    ''' Starts the first pass. The rows counted are those returned by the resource filter formatted
    ''' with True. When none come back, only an information box is shown and no thread is started.
    ''' The count stored here is recomputed from Migrate=true rows as soon as the pass starts.
    ''' </summary>
    Private Sub SimpleButton1_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Try
            Dim projectSelects As DataRow() = dtProjects.Select(String.Format(My.Resources.Text_ProjectUnExpiredContains, True))
            If projectSelects.Length <> 0 Then
                If MessageBox.Show(My.Resources.Text_Msg_ProjectsToMigrate & Environment.NewLine & My.Resources.Text_Msg_ProjectsImportToService & Environment.NewLine & My.Resources.Msg_Continuar, My.Resources.Text_ConfirmationRequired, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Me.ProjectsCount = projectSelects.Length
                    ' RunMethod receives a new Thread whose body calls LoadingImportProject with
                    ' this same callback object. Every FireEvent that the pass makes on it
                    ' therefore raises LoadingImportProject_GralCallBack.
                    Me.LoadingImportBackground.RunMethod(New Threading.Thread(Sub() Me.LoadingImportProject(Me.LoadingImportBackground)))
                End If
            Else
                MessageBox.Show(My.Resources.Text_Msg_ProjectSelectToMigrate, My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_ErrorExecuteProcess, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub SimpleButton2_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        Try
            LoadProjects()
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_Msg_LoadServiceData, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region

#Region "Grid"
    ''' <summary>
    ''' Rows locked by MarkMigratedProjects carry DBNull in Migrate. The editor opened on such a row
    ''' is made read-only, so a project already migrated cannot be checked again. The focused row
    ''' decides this for whichever cell opened the editor.
    ''' </summary>
    Private Sub GridView2_ShownEditor(sender As Object, e As EventArgs) Handles GridView2.ShownEditor
        CType(sender, GridView).ActiveEditor.Properties.ReadOnly = GridView2.GetRowCellValue(GridView2.FocusedRowHandle, "Migrate") Is DBNull.Value
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        SelectAllProjectsToMigrate(True)
    End Sub

    Private Sub SeUnSelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UnselectAllToolStripMenuItem.Click
        SelectAllProjectsToMigrate(False)
    End Sub

    ''' <summary>
    ''' Sets Migrate on every row except those holding DBNull, so the locked rows stay locked. On a
    ''' table that is Nothing or empty it does nothing.
    ''' </summary>
    Private Sub SelectAllProjectsToMigrate(ByVal selectAll As Boolean)
        If dtProjects IsNot Nothing AndAlso dtProjects.Rows.Count > 0 Then
            For Each row As DataRow In dtProjects.Rows
                If row.Item("Migrate") IsNot DBNull.Value Then
                    row.Item("Migrate") = selectAll
                End If
            Next
        End If
    End Sub

#End Region

#Region "BackGround"
    'Carga de projectos
    Public Sub LoadProjects()
        ' Clears the previous results first and then hands LoadingSplashProject to a new thread.
        ' This Catch only sees failures raised while starting it. Work done on that thread reports
        ' through LoadingSplashBackground_GralCallBack instead.
        Try
            ClearObjectSearch()
            Me.LoadingSplashBackground.RunMethod(New Threading.Thread(Sub() LoadingSplashProject(Me.LoadingSplashBackground)))
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_Error_LoadProjectBackground, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' On success the events arrive as Start, then one result marker, then Stop, then Project, then
    ''' a second Stop from Finally, which hides an already hidden splash. On an exception the order
    ''' is Start, then the error or cancel marker, then Stop. In that case Project is never sent, so
    ''' SimpleButton1 stays disabled and only the error case enables SimpleButton2 again.
    ''' </summary>
    Private Sub LoadingSplashProject(ByVal sender As CLS_BackgroundCallBack)
        Try
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressStart})
            ' Both lists are written here on the load thread before any result marker is sent. The
            ' success handler then builds the grid from _projects, and MarkMigratedProjects reads
            ' _projectsDeserialized.
            _projects = LicenseServiceProxy.GetProjects(LicenseInfo.SerialKey)
            _projectsDeserialized = _projectBAL.DeserializeProjects()
            If _projects IsNot Nothing AndAlso _projects.Count > 0 Then
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Text_SucessService_DbMinetra})
            Else
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Text_NoFound_Project_Service})
            End If
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressStop})
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressProject})
        Catch ex As Exception
            If sender.CancellationPending Then
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Process_Cancel})
            Else
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressError, .StrValue = Format(My.Resources.Text_Error_LoadProjectBackground, ex.Message)})
            End If
        Finally
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressStop})
        End Try
    End Sub

    Private Sub LoadingSplashBackground_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom

                Case UpdateProgressError
                    MessageBox.Show(String.Format(My.Resources.Text_Msg_LoadProject, e.Response.StrValue), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    SimpleButton2.Enabled = True

                Case My.Resources.Process_Cancel
                    MessageBox.Show(My.Resources.Text_Msg_LoadProjectCancel, My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case UpdateProgressStart
                    EnableControl(False)
                    Me.LoadingProjects.Show(My.Resources.Title_Msg_LoadingData, My.Resources.Msg_LoadingData)

                Case UpdateProgressStop
                    Me.LoadingProjects.Hide()

                Case My.Resources.Text_SucessService_DbMinetra
                    ' ConverToDataTable appends to the dtProjects instance that ClearObjectSearch
                    ' emptied and returns that same instance. The table is renamed and the
                    ' migrated rows are locked before it is bound to the grid.
                    dtProjects = ConverToDataTable(_projects)
                    dtProjects.TableName = NameOf(dtProjects)
                    MarkMigratedProjects(dtProjects)
                    Me.GridControl1.DataSource = dtProjects

                ' This branch disables SimpleButton1, but on the same path the load thread still
                ' sends Stop and then Project. EnableControl(True) then enables both buttons
                ' again.
                Case My.Resources.Text_NoFound_Project_Service
                    MessageBox.Show(My.Resources.Text_Msg_CanDownload_Projects, My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.SimpleButton1.Enabled = False
                    Me.SimpleButton2.Enabled = True

                ' The load thread sends this marker only when it reached its end without an
                ' exception. It is the only step that enables both buttons after a load.
                Case UpdateProgressProject
                    EnableControl(True)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_Msg_ErrorLoadingProjectInfo, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub EnableControl(ByVal value As Boolean)
        Me.SimpleButton2.Enabled = value
        Me.SimpleButton1.Enabled = value
    End Sub

    ''' <summary>
    ''' For each project in the deserialized list, takes the first dtProjects row returned by the
    ''' resource filter built from its Id. That row gets Migrate set to DBNull, which makes it
    ''' read-only and skipped by select-all, and both CHK_NET and ProjectIdMinetra set to 2.
    ''' Projects in the list with no matching row are ignored.
    ''' </summary>
    Private Sub MarkMigratedProjects(ByVal table As DataTable)
        If Me._projectsDeserialized IsNot Nothing AndAlso Me._projectsDeserialized.Count > 0 Then
            Me._projectsDeserialized.ForEach(Sub(project As CLS_ProjectInfo)
                                                 Dim where As String = String.Format(My.Resources.Text_ProjectContains, project.Id)
                                                 Dim rows As DataRow() = table.Select(where)
                                                 If rows.Length > 0 Then
                                                     rows(0)("Migrate") = DBNull.Value
                                                     rows(0)("CHK_NET") = 2
                                                     rows(0)("ProjectIdMinetra") = 2
                                                     rows(0)("Message") = My.Resources.Text_ProjectAlreadyMigrated
                                                 End If
                                             End Sub)
        End If
    End Sub

    ''' <summary>
    ''' Resets the run state at the start of each first pass. The counters go back to 0, the first
    ''' flags to True, and the run tables lose their rows. dtProjects and the grid are left as they
    ''' are. dtTmpSegRelationsUsers is not emptied here; it is replaced only when a project of the
    ''' new run returns relation rows.
    ''' </summary>
    Private Sub ClearObjects()
        Me.groupIndex = 0
        Me.userIndex = 0
        Me.puestoIndex = 0
        Me.firstGroups = True
        Me.firstUsers = True
        Me.firstPuestos = True
        Me.firstRelationsUsers = True
        Me.firstProjects = True

        If Me.dtTmpProjects IsNot Nothing Then
            Me.dtTmpProjects.Rows.Clear()
        End If

        If Me.dtTmpUsersLocal IsNot Nothing Then
            Me.dtTmpUsersLocal.Rows.Clear()
        End If

        If Me.dtTmpUsers IsNot Nothing Then
            Me.dtTmpUsers.Rows.Clear()
        End If

        If Me.dtTmpUsersSegDbMinetra IsNot Nothing Then
            Me.dtTmpUsersSegDbMinetra.Clear()
        End If

        If Me.dtTmpGroupsLocal IsNot Nothing Then
            Me.dtTmpGroupsLocal.Rows.Clear()
        End If

        If Me.dtTmpGroups IsNot Nothing Then
            Me.dtTmpGroups.Rows.Clear()
        End If

        If Me.dtTmpGroupsSegDbMinetra IsNot Nothing Then
            Me.dtTmpGroupsSegDbMinetra.Clear()
        End If

        If Me.dtTmpPuestosLocal IsNot Nothing Then
            Me.dtTmpPuestosLocal.Rows.Clear()
        End If

        If Me.dtTmpPuestos IsNot Nothing Then
            Me.dtTmpPuestos.Rows.Clear()
        End If

        If Me.dtTmpPuestosSegDbMinetra IsNot Nothing Then
            Me.dtTmpPuestosSegDbMinetra.Clear()
        End If

        If Me.dtTmpProducts IsNot Nothing Then
            Me.dtTmpProducts.Rows.Clear()
        End If
    End Sub
    ''' <summary>
    ''' The first pass runs on the import thread. For each checked row it checks the project's own
    ''' server, then either queues the project directly or reads its groups, relations, puestos and
    ''' users into the run tables. It then queues the project's products, and at the end hands over
    ''' to the second pass by sending UpdateProgressProject. A single CurrentProcess object is
    ''' reused for every event and keeps changing after each FireEvent.
    ''' </summary>
    Private Sub LoadingImportProject(ByVal sender As CLS_BackgroundCallBack)
        Dim i As Integer
        Dim CurrentProcess As New ProcessStatus With {.TypeProcess = TypeProcess.Download, .Status = Funciones.StatusProcess.Downloading,
            .Message = String.Empty}
        Dim connectionString As String
        Dim r As Integer = 0
        i = 0
        Dim index As Integer = 0
        Try
            Call ClearObjects()
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressStart})
            ' The central users, groups and puestos are fetched once per run, before any project
            ' is read. Every project is compared with the same snapshot. A new row from an earlier
            ' project is found later through the Local tables, not through these.
            Me.dtTmpUsersSegDbMinetra = CLS_USUARIO.GetAllUsuarioDbMinetra(CONFIG_CORP.DbMinetraConnectionString)
            ' Each central table is named after CONFIG_CORP.DbMinetraDataBase. The import helpers
            ' compare rowsFinds(0).Table.TableName with this name to tell a central match from a
            ' match in the run's Local table.
            Me.dtTmpUsersSegDbMinetra.TableName = CONFIG_CORP.DbMinetraDataBase

            Me.dtTmpGroupsSegDbMinetra = CLS_GROUP.GetAllGroups(CONFIG_CORP.DbMinetraConnectionString)
            Me.dtTmpGroupsSegDbMinetra.TableName = CONFIG_CORP.DbMinetraDataBase

            Me.dtTmpPuestosSegDbMinetra = CLS_PUESTO.GetAllPuestos(CONFIG_CORP.DbMinetraConnectionString)
            Me.dtTmpPuestosSegDbMinetra.TableName = CONFIG_CORP.DbMinetraDataBase

            ' ClearObjects has just set firstProjects, so each run gets a fresh empty clone of
            ' dtProjects with its columns and the primary key on Id.
            If Me.firstProjects Then
                Me.firstProjects = False
                Me.dtTmpProjects = Me.dtProjects.Clone()
            End If

            ' Rows locked with DBNull in Migrate do not match this filter, so only checked rows
            ' count toward the total used by the progress bar.
            Me.ProjectsCount = Me.dtProjects.Select("Migrate=true").Length

            If Not Me.dtProjects Is Nothing AndAlso Me.dtProjects.Rows.Count > 0 Then
                ' Rows are visited by position. ElementAtOrDefault(i) reads the same row as
                ' Rows(i), so all values read for one project come from one row.
                For i = 0 To Me.dtProjects.Rows.Count - 1
                    If Not Me.dtProjects.Rows(i).Item("Migrate") Is DBNull.Value Then
                        If Me.dtProjects.Rows(i).Item("Migrate") = True Then
                            r = 1
                            ' The Password columns hold the project's own SQL connection, used for
                            ' the reachability check and the connection string below. These reads
                            ' sit outside the per-project Try, so an exception here ends the whole
                            ' pass through the outer Catch instead of failing one project.
                            Dim server As String = dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.PasswordServer))
                            Dim password As String = dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.PasswordPassword))
                            Dim user As String = dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.PasswordUser))
                            Dim database As String = dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.PasswordDatabase))

                            Me.ProjectName = Me.dtProjects.AsEnumerable().ElementAtOrDefault(i)(NameOf(CLS_ProjectInfo.ConfigurationName))
                            Me.ProjectId = Me.dtProjects.AsEnumerable().ElementAtOrDefault(i)(NameOf(CLS_ProjectInfo.Id))
                            Me.LicenseSerial = Me.dtProjects.AsEnumerable().ElementAtOrDefault(i)(NameOf(CLS_ProjectInfo.LicenseSerial))

                            Try
                                ' index counts the selected projects reached so far and is
                                ' reported as Index in the events. The branch for a project whose
                                ' database is already queued adds one more to it.
                                index += 1
                                ' When the host does not answer, none of the CONFIG values are
                                ' changed. The project is reported as Fail and is not queued for
                                ' the second pass.
                                If SqlHelper.IsHostAvailable(server, 2) Then
                                    With CurrentProcess
                                        CurrentProcess.Status = Funciones.StatusProcess.Downloading
                                        .ProjectName = Me.ProjectName
                                        .StepProcess = StepProcess.Projects
                                        ' Progress accumulates across projects. A project that
                                        ' takes the new-project path adds 0.2 here, then 0.2 three
                                        ' times, then 0.2 after products, for a total of 1.0. With
                                        ' two selected projects the bar therefore reads 100 * 1.0
                                        ' / 2 = 50 after the first one.
                                        .Progress += 0.2
                                        .Index = index
                                        .ProjectId = Me.ProjectId
                                        .MessageError = String.Empty
                                    End With
                                    Call Me.LoadingImportProject_FireEvent(CurrentProcess)
                                    connectionString = SqlHelper.BuildSQLConnectionString(server, user, password, database)
                                    CONFIG.PassConnectionString = connectionString
                                    ' These CONFIG values are process-wide. They are set to
                                    ' this project's Ebook connection before its users'
                                    ' permissions and its satellites are read, and are
                                    ' overwritten for every project.
                                    CONFIG.DbSystem = Me.dtProjects.AsEnumerable().ElementAtOrDefault(i)(NameOf(CLS_ProjectInfo.EbookDatabase))
                                    CONFIG.Username = Me.dtProjects.AsEnumerable().ElementAtOrDefault(i)(NameOf(CLS_ProjectInfo.EbookUser))
                                    CONFIG.Server = Me.dtProjects.AsEnumerable().ElementAtOrDefault(i)(NameOf(CLS_ProjectInfo.EbookServer))
                                    CONFIG.Password = Me.dtProjects.AsEnumerable().ElementAtOrDefault(i)(NameOf(CLS_ProjectInfo.EbookPassword))
                                    CONFIG.LicenseSerial = Me.LicenseSerial
                                    r = r + 1
                                    ' The filter is built from this project's PasswordDatabase and
                                    ' PasswordServer and is run against the projects already
                                    ' queued in this run. A match means that database was read for
                                    ' an earlier project, so its groups, puestos and users are not
                                    ' read again.
                                    Dim ParamSegProyectos As String = String.Format(My.Resources.Text_ProjectSegContains, dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.PasswordDatabase)), dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.PasswordServer)))
                                    Dim rowsSegPro As DataRow() = Me.dtTmpProjects.Select(ParamSegProyectos)
                                    Me.dtTmpProjects.Select(String.Format(My.Resources.Text_ProjectContains, Me.dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.Id))))

                                    ' In this branch the project is still queued, but Progress
                                    ' gains 0.8 instead of three steps of 0.2. This project
                                    ' therefore adds 0.2 + 0.8 + 0.2 = 1.2, and MinetraResult
                                    ' records the result of the match.
                                    If Not rowsSegPro Is Nothing AndAlso rowsSegPro.Length > 0 Then
                                        CurrentProcess.Progress += 0.8
                                        Call Me.LoadingImportProject_FireEvent(CurrentProcess)
                                        Me.dtTmpProjects.ImportRow(Me.dtProjects.AsEnumerable().ElementAtOrDefault(i))
                                        Dim rowsProjects As DataRow() = Me.dtTmpProjects.Select(String.Format(My.Resources.Text_ProjectContains, Me.dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.Id))))
                                        If rowsProjects.Length > 0 Then
                                            rowsProjects(0).Item("MinetraResult") = "El proyecto ya existe"
                                        End If

                                        index += 1
                                    Else
                                        ' Each helper gets a fresh table read through this
                                        ' project's connection. It adds the bookkeeping columns to
                                        ' that table and stamps each row with ProjectName and
                                        ' ProjectId before copying it into the run tables.
                                        Dim groupsImported As Boolean = Me.LoadingImportProject_Groups(CLS_GROUP.GetAllGroups(connectionString))
                                        CurrentProcess.Progress += 0.2
                                        Call Me.LoadingImportProject_FireEvent(CurrentProcess)

                                        Me.LoadingImportProject_Relations(CLS_GROUP.GetAllRelations(connectionString))
                                        Me.LoadingImportProject_Puestos(CLS_PUESTO.GetAllPuestos(connectionString))
                                        CurrentProcess.Progress += 0.2
                                        Call Me.LoadingImportProject_FireEvent(CurrentProcess)

                                        Me.LoadingImportProject_Users(CLS_USUARIO.GetAllUsuario_(connectionString))
                                        CurrentProcess.Progress += 0.2
                                        Call Me.LoadingImportProject_FireEvent(CurrentProcess)

                                        ' The project row is queued only after all three helpers
                                        ' have returned. If any of them throws, for example the
                                        ' rethrow in LoadingImportProject_Users, this line is
                                        ' skipped and the project never reaches the second pass.
                                        Me.dtTmpProjects.ImportRow(Me.dtProjects.AsEnumerable().ElementAtOrDefault(i))

                                        Dim rowsProjects As DataRow() = Me.dtTmpProjects.Select(String.Format(My.Resources.Text_ProjectContains, Me.dtProjects.Rows(i).Item(NameOf(CLS_ProjectInfo.Id))))
                                        If rowsProjects.Length > 0 Then
                                            rowsProjects(0).Item("MinetraResult") = "El proyecto no existe"
                                        End If

                                    End If

                                    Try

                                        ' Failures while reading products or satellites are only
                                        ' written to the console, and the project still gets its
                                        ' final products event. ProjectId is a String passed to an
                                        ' Integer parameter, so it is converted at the call. The
                                        ' satellites are read only when the Ebook server set in
                                        ' CONFIG answers.
                                        Me._projectProducts = CLS_ProductsProcess.GetProducts(New CLS_ProjectInfo With {.Id = Me.ProjectId, .LicenseSerial = Me.LicenseSerial})

                                        If SqlHelper.IsHostAvailable(CONFIG.Server, 5) Then
                                            Dim satellites As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites()
                                            LoadingImportProject_Producto(satellites, Me.ProjectId, Me.ProjectName)
                                        End If

                                    Catch ex As Exception
                                        System.Console.WriteLine(My.Resources.Text_Msg_ErrorGetSatelliteManager + ex.Message)
                                    End Try
                                    ' The last 0.2 of the project and the Products step are sent
                                    ' together. The import handler writes this status into
                                    ' GridColumn2's field.
                                    With CurrentProcess
                                        .Progress += 0.2
                                        .StepProcess = StepProcess.Products
                                    End With
                                    Call Me.LoadingImportProject_FireEvent(CurrentProcess)
                                Else
                                    ' Progress is set to the number of projects reached so far. If
                                    ' the second of three selected projects is unreachable, the
                                    ' bar jumps to 100 * 2 / 3 = 66.
                                    CurrentProcess.Status = Funciones.StatusProcess.Fail
                                    CurrentProcess.Index = index
                                    CurrentProcess.Progress = index
                                    CurrentProcess.ProjectId = Me.ProjectId
                                    CurrentProcess.MessageError = My.Resources.Text_HostNoAvailable
                                    Call Me.LoadingImportProject_FireEvent(CurrentProcess)
                                End If

                            Catch ex As Exception
                                ' A failure ends only the current project, and the loop moves on
                                ' to the next row. Index here is the row position i, not the
                                ' counter. Progress is rounded up to a whole number, so 1.4
                                ' becomes 2. The next project sets Status back to Downloading
                                ' before its first event.
                                With CurrentProcess
                                    CurrentProcess.Status = Funciones.StatusProcess.Fail
                                    .Index = i
                                    .Progress = Math.Ceiling(.Progress)
                                    .ProjectId = Me.ProjectId
                                    .MessageError = String.Format(My.Resources.Text_Error_ImportProject, ex.Message)
                                    Call Me.LoadingImportProject_FireEvent(CurrentProcess)
                                End With
                            End Try

                        End If
                    End If
                Next

                ' This marker is sent only when dtProjects had rows. Its handler is what starts
                ' the second pass.
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressProject})

            End If

        Catch ex As Exception
            ' This Catch is reached by failures outside the per-project Try, such as the central
            ' table fetches or the credential reads. On this path UpdateProgressProject is not
            ' sent, so the second pass does not start.
            If sender.CancellationPending Then
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Process_Cancel})
            Else
                With CurrentProcess
                    CurrentProcess.Status = Funciones.StatusProcess.Fail
                    .Index = index
                    .Progress = Math.Ceiling(.Progress)
                    .ProjectId = Me.ProjectId
                    .MessageError = String.Format(My.Resources.Text_Error_ImportProject, ex.Message)
                End With
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressError, .StrValue = CurrentProcess.MessageError})
            End If
        Finally
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressStop})
        End Try
    End Sub

    ''' <summary>
    ''' Handles the first pass's events. Status events update the splash and the grid row of the
    ''' project they name. The final markers decide whether the second pass starts and whether the
    ''' buttons come back.
    ''' </summary>
    Private Sub LoadingImportProject_GralCallBack(ByVal sender As Object, ByVal e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom

                Case UpdateProgressError
                    MessageBox.Show(String.Format(My.Resources.Text_Msg_LoadProject, e.Response.StrValue), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case LoadUpdatImport
                    ' Every LoadUpdatImport event comes from LoadingImportProject_FireEvent and
                    ' carries a ProcessStatus. The row is found in dtProjects by the resource
                    ' filter built from its ProjectId, and an event whose project has no row
                    ' changes nothing.
                    Dim readProcessStatus As ProcessStatus = TryCast(e.Response.Obj, ProcessStatus)
                    Dim selectRows As DataRow() = Me.dtProjects.Select(String.Format(My.Resources.Text_ProjectContains, readProcessStatus.ProjectId))
                    If selectRows IsNot Nothing AndAlso selectRows.Length > 0 Then
                        Dim row As DataRow = selectRows(0)
                        Me.LoadingImport.SetDescription(String.Format(My.Resources.Text_StatusImportRelations, readProcessStatus.Index, Me.ProjectsCount))
                        ' The percentage is 100 times the accumulated Progress divided by
                        ' ProjectsCount, and Math.Max keeps the divisor at least 1. For example,
                        ' with three selected projects and Progress 1.2 the bar shows CInt(40) =
                        ' 40.
                        Me.LoadingImport.SetProgressValue(CInt(100 * readProcessStatus.Progress / Math.Max(1, Me.ProjectsCount)))
                        ' A status with no error updates only the column of its step, and steps
                        ' other than Projects and Products change no cell. A status carrying an
                        ' error writes the status and the error to both columns.
                        If String.IsNullOrWhiteSpace(readProcessStatus.MessageError) Then
                            Select Case readProcessStatus.StepProcess
                                Case StepProcess.Projects
                                    Me.UpdateControl_StatusRow(row, Me.GridColumn7.FieldName, readProcessStatus)
                                Case StepProcess.Products
                                    Me.UpdateControl_StatusRow(row, Me.GridColumn2.FieldName, readProcessStatus)
                            End Select
                        Else
                            Me.UpdateControl_StatusRow(row, Me.GridColumn7.FieldName, readProcessStatus)
                            Me.UpdateControl_StatusRow(row, Me.GridColumn2.FieldName, readProcessStatus)
                        End If
                    End If

                Case My.Resources.Process_Cancel
                    MessageBox.Show(My.Resources.Text_Msg_ImportProjectCancel, My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case UpdateProgressStart
                    ' Both buttons stay disabled from here until the second pass has stopped, or
                    ' until this pass stops without starting it.
                    EnableControl(False)
                    Me.LoadingImport.SetProgressValue(0)
                    Me.LoadingImport.SetDescription(String.Format(My.Resources.Text_StatusImportProject, e.Response.StrValue, e.Response.IntValue + 1, Me.ProjectsCount))
                    Me.LoadingImport.Show()

                ' Sent last on every path: after UpdateProgressProject, or after an error that ended
                ' the pass before it. While the second pass runs, the buttons stay disabled: a
                ' reload or a new run would empty the dtTmp tables it is writing.
                Case UpdateProgressStop
                    Me.LoadingImport.Hide()
                    EnableControl(Me.LoadingRelationsBackground.ThreadToRun Is Nothing OrElse Not Me.LoadingRelationsBackground.ThreadToRun.IsAlive)

                Case UpdateProgressProject
                    ' The splash is hidden before the second pass shows its own splash.
                    Me.LoadingImport.Hide()
                    If Not Me.dtTmpProjects Is Nothing AndAlso Me.dtTmpProjects.Rows.Count > 0 Then
                        ' The second pass starts only when at least one project was queued. The
                        ' buttons are enabled again when it stops, not when it is launched.
                        Me.LoadingRelationsBackground.RunMethod(New Threading.Thread(Sub() LoadingRelations(Me.LoadingRelationsBackground)))
                    End If
                    EnableControl(Me.LoadingRelationsBackground.ThreadToRun Is Nothing OrElse Not Me.LoadingRelationsBackground.ThreadToRun.IsAlive)
            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_Msg_Error_LoadImportBackground, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    ''' <summary>
    ''' Second pass. It walks the projects queued in dtTmpProjects and writes each one to the
    ''' central database in a fixed order: project, groups, puestos, users, products. Users must
    ''' come after groups and puestos because their GroupId and Puesto are read from the
    ''' IdDbMinetra values the earlier steps store.
    ''' </summary>
    Private Sub LoadingRelations(ByVal sender As CLS_BackgroundCallBack)
        Try
            Dim i As Integer = 0
            Dim services As New DbMinetraWS.Service()
            Dim bal As New CLS_Project

            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressStart})

            If Me.dtTmpProjects IsNot Nothing AndAlso Me.dtTmpProjects.Rows.Count > 0 Then
                ' Each project that completes adds 0.2 five times, for a total of 1.0. With four
                ' queued projects the bar reads 25 after the first and 100 after the last. The
                ' Processing event for products adds nothing.
                Me.ProjectsCount = Me.dtTmpProjects.Rows.Count
                Dim CurrentProcess As New ProcessStatus With {.TypeProcess = TypeProcess.Import, .Message = String.Empty,
                    .MessageError = String.Empty, .Progress = 0}
                ' Queued rows are visited in the order the first pass imported them. New groups
                ' and puestos saved for an earlier project can therefore be found by later
                ' projects' users through the Local tables.
                For Each dr As DataRow In Me.dtTmpProjects.Rows
                    Try
                        i += 1
                        Me.ProjectInfo = bal.GetEntityObject(dr)
                        CurrentProcess.Status = Funciones.StatusProcess.Processing
                        CurrentProcess.ProjectName = Me.ProjectInfo.ConfigurationName
                        CurrentProcess.StepProcess = StepProcess.Projects
                        CurrentProcess.Index = i
                        CurrentProcess.ProjectId = Me.ProjectInfo.Id
                        CurrentProcess.MessageError = String.Empty
                        Call LoadingRelations_FireEvent(CurrentProcess)
                        If Me.ProjectInfo IsNot Nothing Then
                            ' Before the save, the central connection from CONFIG_CORP replaces
                            ' the Minetra values the row carried.
                            Me.ProjectInfo.MinetraDatabase = CONFIG_CORP.DbMinetraDataBase
                            Me.ProjectInfo.MinetraPassword = CONFIG_CORP.DbMinetraPassword
                            Me.ProjectInfo.MinetraServer = CONFIG_CORP.DbMinetraServer
                            Me.ProjectInfo.MinetraUser = CONFIG_CORP.DbMinetraUser

                            ' A positive id returned by SaveProjectsLocal becomes Consecutivo. The
                            ' project is then sent through SaveProjectsWS and the id is written
                            ' into the queued row.
                            Dim savedProjectId As Integer = bal.SaveProjectsLocal(Me.ProjectInfo, Me.LicenseSerial)
                            If savedProjectId > 0 Then
                                Me.ProjectInfo.Consecutivo = savedProjectId
                                bal.SaveProjectsWS(Me.ProjectInfo)
                                dr("ProjectIdMinetra") = savedProjectId
                            End If
                        End If

                        ' The gate reads Consecutivo, which the row may already hold a positive
                        ' value for, since ConverToDataTable copied item.Consecutivo. Such a
                        ' project continues even if the save returned 0. When Consecutivo is 0,
                        ' none of the project's later steps run and no Success event is sent for
                        ' it.
                        If Me.ProjectInfo.Consecutivo > 0 Then
                            CurrentProcess.Status = Funciones.StatusProcess.Success
                            CurrentProcess.StepProcess = StepProcess.Projects
                            CurrentProcess.Progress += 0.2
                            Call LoadingRelations_FireEvent(CurrentProcess)

                            'Relations Groups
                            If Me.dtTmpGroupsLocal IsNot Nothing AndAlso Me.dtTmpGroupsLocal.Rows.Count > 0 Then
                                ' Only groups in the Local table are saved, and only those stamped
                                ' with this project's id. Groups that matched a central row are
                                ' never written, and users reach those groups through the central
                                ' id.
                                Dim rowsGroups As DataRow() = Me.dtTmpGroupsLocal.Select(String.Format(My.Resources.Text_ProjectId, Me.ProjectInfo.Id))
                                If rowsGroups IsNot Nothing AndAlso rowsGroups.Count > 0 Then
                                    For Each RowGroup As DataRow In rowsGroups
                                        If RowGroup("ProjectId") = Me.ProjectInfo.Id Then
                                            Try
                                                Dim idGroupMinetra As Integer = CLS_GROUP.GetEntityObject(RowGroup).SaveInDbMinetra(Me.ProjectInfo.Id, Me.ProjectInfo.LicenseSerial)
                                                If idGroupMinetra > 0 Then
                                                    RowGroup("IdDbMinetra") = idGroupMinetra
                                                End If
                                            Catch ex As Exception
                                                ' A group that fails to save keeps IdDbMinetra = 0.
                                                ' Users mapped to it by name then skip the
                                                ' assignment at 936 and keep whatever GroupId
                                                ' GetEntityObject gave them.
                                                RowGroup("IdDbMinetra") = 0
                                            End Try

                                        End If
                                    Next
                                End If
                            End If
                            CurrentProcess.Status = Funciones.StatusProcess.Success
                            CurrentProcess.StepProcess = StepProcess.Groups
                            CurrentProcess.Progress += 0.2
                            Call LoadingRelations_FireEvent(CurrentProcess)
                            'Relaciones puestos
                            If Me.dtTmpPuestosLocal IsNot Nothing AndAlso Me.dtTmpPuestosLocal.Rows.Count > 0 Then
                                ' Puestos in the Local table that belong to this project are saved
                                ' one by one. A failed save stores 0 in IdDbMinetra and does not
                                ' stop the loop.
                                Dim rowsPue As DataRow() = Me.dtTmpPuestosLocal.Select(String.Format(My.Resources.Text_ProjectId, Me.ProjectInfo.Id))
                                If rowsPue.Length > 0 Then
                                    For Each rowPues As DataRow In rowsPue
                                        Try
                                            Dim idPuesto As Integer = CLS_PUESTO.GetEntityObject(rowPues).SaveInDbMinetra(Me.LicenseSerial)
                                            If idPuesto > 0 Then
                                                rowPues("IdDbMinetra") = idPuesto
                                            End If
                                        Catch ex As Exception
                                            rowPues("IdDbMinetra") = 0
                                        End Try
                                    Next
                                End If
                            End If

                            CurrentProcess.Status = Funciones.StatusProcess.Success
                            CurrentProcess.StepProcess = StepProcess.Puess
                            CurrentProcess.Progress += 0.2
                            Call LoadingRelations_FireEvent(CurrentProcess)
                            If Me.dtTmpUsersLocal IsNot Nothing AndAlso Me.dtTmpUsersLocal.Rows.Count > 0 Then
                                ' Only users queued as new for this project are imported. Users
                                ' that matched by initials, including those with the admin or
                                ' system name, were never put in the Local table.
                                Dim rowsUsers As DataRow() = Me.dtTmpUsersLocal.Select(String.Format(My.Resources.Text_ProjectId, Me.ProjectInfo.Id))
                                For Each r As DataRow In rowsUsers
                                    Dim UserProject As CLS_USUARIO = CLS_USUARIO.GetEntityObject(r)
                                    Dim whereRelations As String = String.Format(My.Resources.Text_RelationUserAdd, r("IdMinetra"), r("ProjectId"))

                                    Dim rowsUserAdd As DataRow() = Me.dtTmpSegRelationsUsers.Select(whereRelations)

                                    Dim where As String = String.Format(My.Resources.Text_GroupNameSegUser, r(NameOf(CLS_GROUP.NombreGrupo)))
                                    Dim rowsGroupRelations As DataRow() = Me.dtTmpGroupsSegDbMinetra.Select(where)
                                    ' GroupId is resolved in this order. First the central group
                                    ' with the same name. Then this run's saved local group, used
                                    ' only if its IdDbMinetra is above 0. If the name is in
                                    ' neither table, the value 1 is used.
                                    If rowsGroupRelations.Length > 0 Then
                                        UserProject.GroupId = rowsGroupRelations(0)(NameOf(CLS_GROUP.IdGroup))
                                    Else
                                        Dim rowsGroupRelationsLocal As DataRow() = Me.dtTmpGroupsLocal.Select(where)
                                        If rowsGroupRelationsLocal.Length > 0 Then
                                            If rowsGroupRelationsLocal(0)("IdDbMinetra") IsNot DBNull.Value AndAlso rowsGroupRelationsLocal(0)("IdDbMinetra") > 0 Then
                                                UserProject.GroupId = rowsGroupRelationsLocal(0)("IdDbMinetra")
                                            End If
                                        Else
                                            UserProject.GroupId = 1
                                        End If
                                    End If
                                    ' Puesto is resolved in the same order as GroupId, by name
                                    ' first in the central puestos, then in the run's saved local
                                    ' puestos, and otherwise as 1. When a local match has a null
                                    ' or 0 IdDbMinetra, Puesto keeps the value GetEntityObject
                                    ' gave it, and that value then decides the check below.
                                    Dim wherePuesto As String = String.Format(My.Resources.Text_PuestoUsersSegDbMinetra, r(NameOf(CLS_PUESTO.NombrePuesto)))
                                    Dim rowsPuestoRelations As DataRow() = Me.dtTmpPuestosSegDbMinetra.Select(wherePuesto)
                                    If rowsPuestoRelations.Length > 0 Then
                                        UserProject.Puesto = rowsPuestoRelations(0)(NameOf(CLS_PUESTO.IdPuesto))
                                    Else
                                        Dim rowsPuestoLocalSegRelations As DataRow() = Me.dtTmpPuestosLocal.Select(wherePuesto)
                                        If rowsPuestoLocalSegRelations.Length > 0 Then
                                            If rowsPuestoLocalSegRelations(0)("IdDbMinetra") IsNot DBNull.Value AndAlso rowsPuestoLocalSegRelations(0)("IdDbMinetra") > 0 Then
                                                UserProject.Puesto = rowsPuestoLocalSegRelations(0)("IdDbMinetra")
                                            End If
                                        Else
                                            UserProject.Puesto = 1
                                        End If
                                    End If

                                    Try
                                        ' Both ids must be above 0 before the user is imported;
                                        ' otherwise 0 is stored as the user's IdDbMinetra. If no
                                        ' relation row matched whereRelations, rowsUserAdd(0)
                                        ' throws and the Catch also stores 0, so one user never
                                        ' stops the loop.
                                        If UserProject.GroupId > 0 And UserProject.Puesto > 0 Then
                                            Dim userId As Integer = UserProject.ImportToDbMinetra(rowsUserAdd(0), Me.LicenseSerial)
                                            If userId > 0 Then
                                                r("IdDbMinetra") = userId
                                                Dim copyFiles As String() = {CStr(rowsUserAdd(0)(NameOf(CLS_RelationUserAdd.Documento))), CStr(rowsUserAdd(0)(NameOf(CLS_RelationUserAdd.Firma))), CStr(rowsUserAdd(0)(NameOf(CLS_RelationUserAdd.Clave)))}
                                                ' The import is recorded against the user's
                                                ' Iniciales and local ID, the new central id, the
                                                ' project Id and the license serial, with 0 as the
                                                ' third argument.
                                                CLS_DBMINETRA.SaveRelationImport(UserProject.Iniciales, UserProject.ID, 0, userId, Me.ProjectInfo.Id, Me.LicenseSerial)
                                            End If
                                        Else
                                            r("IdDbMinetra") = 0
                                        End If
                                    Catch ex As Exception
                                        r("IdDbMinetra") = 0
                                    End Try
                                Next
                            End If
                            CurrentProcess.Status = Funciones.StatusProcess.Success
                            CurrentProcess.StepProcess = StepProcess.Users
                            CurrentProcess.Progress += 0.2
                            Call LoadingRelations_FireEvent(CurrentProcess)

                            ' After a 100 ms pause, a Processing event for the Products step goes
                            ' out before any product is saved, so the grid shows products as in
                            ' progress.
                            System.Threading.Thread.Sleep(100)
                            CurrentProcess.Status = Funciones.StatusProcess.Processing
                            CurrentProcess.StepProcess = StepProcess.Products

                            Call LoadingRelations_FireEvent(CurrentProcess)

                            Dim productoBusiness As New CLS_ProductoSatelliteBAL()

                            If Me.dtTmpProducts IsNot Nothing AndAlso dtTmpProducts.Rows.Count > 0 Then
                                ' Only the product rows stamped with this project's Id during the
                                ' first pass are saved.
                                Dim rowsProduct As DataRow() = Me.dtTmpProducts.Select(String.Format(My.Resources.Text_ProjectContains, Me.ProjectInfo.Id))
                                If rowsProduct.Length > 0 Then
                                    ' These globals are set to the current project before
                                    ' SaveByNameDbMinetra is called for its products.
                                    CONFIG.ProjectCode = Me.ProjectInfo.Id
                                    CONFIG.LicenseSerial = Me.ProjectInfo.LicenseSerial
                                    For Each rp As DataRow In rowsProduct
                                        Try
                                            Dim idProduct As Integer = productoBusiness.SaveByNameDbMinetra(productoBusiness.GetEntityObject(rp))
                                            ' A positive id marks the product Success and stores
                                            ' the id. Zero marks it Fail and stores 0. When the
                                            ' save throws, only IdMinetra is set to 0 and Status
                                            ' keeps the 0 given in the first pass.
                                            rp(NameOf(CLS_ProductoSatelliteInfo.Status)) = If(idProduct > 0, Funciones.StatusProcess.Success, Funciones.StatusProcess.Fail)
                                            rp("IdMinetra") = If(idProduct > 0, idProduct, 0)
                                        Catch ex As Exception
                                            rp("IdMinetra") = 0
                                        End Try
                                    Next
                                End If
                            End If

                            ' The final event of a project carries the finish message. The
                            ' relations handler writes it to the message column and, because of
                            ' cleanCheck, clears GridColumn16's field for that row.
                            CurrentProcess.Status = Funciones.StatusProcess.Success
                            CurrentProcess.StepProcess = StepProcess.Products
                            With CurrentProcess
                                .Progress += 0.2
                                .Message = My.Resources.Text_ImportFinishProcess
                            End With

                            Call LoadingRelations_FireEvent(CurrentProcess)
                        End If
                    Catch ex As Exception
                        ' A failure in one project shows a message, and the loop goes on with the
                        ' next queued row. Cells for the steps that project did not reach keep
                        ' their last status.
                        MessageBox.Show(My.Resources.Text_Error_ImportProjects + ex.Message, My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                Next


            Else
                ' When nothing is queued, a message is shown, but UpdateProgressProject is still
                ' sent next. The completion handler therefore runs and sets Complete.
                MessageBox.Show(String.Format(My.Resources.Text_Msg_ProjectsNoFound), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressProject})

        Catch ex As Exception
            ' The flag is read from LoadingRelationsBackground, the same object passed in as
            ' sender.
            If Me.LoadingRelationsBackground.CancellationPending Then
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = My.Resources.Process_Cancel})
            Else
                Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressError, .StrValue = Format(My.Resources.Text_Msg_LoadImportRelation, ex.Message)})
            End If
        Finally
            Call sender.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = UpdateProgressStop})
        End Try
    End Sub

    ''' <summary>
    ''' Handles the second pass's events. Start and Stop show and hide the relations splash, status
    ''' events update grid rows, and the completion marker saves the project list again.
    ''' </summary>
    Private Sub LoadingRelations_GralCallBack(ByVal sender As Object, ByVal e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom

                Case UpdateProgressError
                    MessageBox.Show(String.Format(My.Resources.Text_Msg_LoadProject, e.Response.StrValue), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                Case My.Resources.Process_Cancel
                    MessageBox.Show(String.Format(My.Resources.Text_ImportProjectNoFound), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)


                Case UpdateProgressStart
                    Me.LoadingRelationsSplash.SetProgressValue(0)
                    ' IntValue is read from the Start event, and the description is built from it
                    ' plus one.
                    Me.LoadingRelationsSplash.SetDescription(String.Format(My.Resources.Text_StatusImportProductRelation, e.Response.IntValue + 1, Me.ProjectsCount))
                    Me.LoadingRelationsSplash.Show()

                Case UpdateProgressStop
                    Me.LoadingRelationsSplash.Hide()
                    ' Stop is the only place the buttons are enabled again after a second pass,
                    ' because the first pass's handler kept them disabled while this thread was
                    ' alive.
                    EnableControl(True)
                Case LoadUpdatProject
                    Dim readProcessStatus As ProcessStatus = TryCast(e.Response.Obj, ProcessStatus)
                    Dim selectRows As DataRow() = Me.dtProjects.Select(String.Format(My.Resources.Text_ProjectContains, readProcessStatus.ProjectId))
                    If selectRows IsNot Nothing AndAlso selectRows.Length > 0 Then
                        Dim row As DataRow = selectRows(0)
                        Me.LoadingRelationsSplash.SetDescription(String.Format(My.Resources.Text_RelationsMigrateUserStatus, readProcessStatus.Index, Me.ProjectsCount))
                        ' Uses the same formula as the first pass, divided by the count of queued
                        ' projects. For example, Progress 2.0 with four queued projects gives 50.
                        Me.LoadingRelationsSplash.SetProgressValue(CInt(100 * readProcessStatus.Progress / Math.Max(1, Me.ProjectsCount)))
                        If String.IsNullOrWhiteSpace(readProcessStatus.MessageError) Then
                            Select Case readProcessStatus.StepProcess
                                Case StepProcess.Projects
                                    Me.UpdateControl_StatusRow(row, Me.GridColumn7.FieldName, readProcessStatus)
                                Case StepProcess.Products
                                    ' Only a Products status with no error clears GridColumn16's
                                    ' field for the row, and a status with an error never does.
                                    Me.UpdateControl_StatusRow(row, Me.GridColumn2.FieldName, readProcessStatus, True)
                            End Select
                        Else
                            Me.UpdateControl_StatusRow(row, Me.GridColumn7.FieldName, readProcessStatus)

                            Me.UpdateControl_StatusRow(row, Me.GridColumn2.FieldName, readProcessStatus)
                        End If
                    End If


                Case UpdateProgressProject
                    ' Reloads the project list for the serial through _projectBAL and serializes
                    ' it when it is not empty. On the next load, LoadingSplashProject calls
                    ' DeserializeProjects on the same object, and the result feeds
                    ' MarkMigratedProjects.
                    Dim dataProjects As List(Of CLS_ProjectInfo) = Me._projectBAL.GetProjects(Me.LicenseInfo.SerialKey)

                    If dataProjects IsNot Nothing AndAlso dataProjects.Count > 0 Then
                        Me._projectBAL.SerializeProjects(dataProjects)
                    End If

                    ' The Yes/No answer is not read, and Complete is set whichever button is
                    ' pressed.
                    MessageBox.Show(My.Resources.Text_ProcessCompleteSaveRelations + Environment.NewLine +
                        My.Resources.Text_ProcessMigrationFinishProductFile, My.Resources.Text_ConfirmationRequired, MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                    Me.Complete = True

            End Select
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_Error_ImportProductRelations, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

#Region "LoadingEvents"

    ''' <summary>
    ''' Each status event of the second pass is followed by a 10 ms pause on the pass's thread. The
    ''' first pass's version of this method does not pause.
    ''' </summary>
    Private Sub LoadingRelations_FireEvent(ByVal stateProcess As ProcessStatus)
        Me.LoadingRelationsBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = LoadUpdatProject, .Obj = stateProcess})
        System.Threading.Thread.Sleep(10)
    End Sub
    Private Sub LoadingImportProject_FireEvent(ByVal stateProcess As ProcessStatus)
        Me.LoadingImportBackground.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = LoadUpdatImport, .Obj = stateProcess})
    End Sub

    ''' <summary>
    ''' The edit is wrapped in BeginEdit and EndEdit, so the status and message are committed to the
    ''' row together. An error message, when present, replaces the normal message in GridColumn3's
    ''' field. cleanCheck also sets GridColumn16's field to DBNull.
    ''' </summary>
    Private Sub UpdateControl_StatusRow(ByVal row As DataRow, ByVal fieldName As String, ByVal processStatus As ProcessStatus, Optional ByVal cleanCheck As Boolean = False)
        row.BeginEdit()
        row.Item(fieldName) = processStatus.Status
        If Not String.IsNullOrWhiteSpace(processStatus.MessageError) Then
            row.Item(Me.GridColumn3.FieldName) = processStatus.MessageError
        Else
            row.Item(Me.GridColumn3.FieldName) = processStatus.Message
        End If

        If cleanCheck Then
            row.Item(Me.GridColumn16.FieldName) = DBNull.Value
        End If
        row.EndEdit()
    End Sub

#End Region

#Region "ClearObjects"
    ''' <summary>
    ''' Runs before each list load. It empties _projects in place, the rows of dtProjects, which the
    ''' bound grid follows, and every run table, and sets all five first flags back to True. The
    ''' IdLocal counters are left for ClearObjects to reset when a pass starts.
    ''' </summary>
    Private Sub ClearObjectSearch()
        Try
            If Me._projects IsNot Nothing Then
                Me._projects.Clear()
            End If

            If Me.dtProjects IsNot Nothing Then
                Me.dtProjects.Rows.Clear()
            End If
            If Me.dtTmpProjects IsNot Nothing Then
                Me.dtTmpProjects.Rows.Clear()
            End If

            If Me.dtTmpUsersLocal IsNot Nothing Then
                Me.dtTmpUsersLocal.Rows.Clear()
            End If

            If Me.dtTmpUsers IsNot Nothing Then
                Me.dtTmpUsers.Rows.Clear()
            End If

            If Me.dtTmpUsersSegDbMinetra IsNot Nothing Then
                Me.dtTmpUsersSegDbMinetra.Clear()
            End If

            If Me.dtTmpGroupsLocal IsNot Nothing Then
                Me.dtTmpGroupsLocal.Rows.Clear()
            End If

            If Me.dtTmpGroups IsNot Nothing Then
                Me.dtTmpGroups.Rows.Clear()
            End If

            If Me.dtTmpGroupsSegDbMinetra IsNot Nothing Then
                Me.dtTmpGroupsSegDbMinetra.Clear()
            End If

            If Me.dtTmpPuestosLocal IsNot Nothing Then
                Me.dtTmpPuestosLocal.Rows.Clear()
            End If

            If Me.dtTmpPuestos IsNot Nothing Then
                Me.dtTmpPuestos.Rows.Clear()
            End If

            If Me.dtTmpPuestosSegDbMinetra IsNot Nothing Then
                Me.dtTmpPuestosSegDbMinetra.Clear()
            End If

            If Me.dtTmpSegRelationsUsers IsNot Nothing AndAlso Me.dtTmpSegRelationsUsers.Rows.Count > 0 Then
                If Me.dtProjects IsNot Nothing Then
                    Me.dtProjects.Rows.Clear()
                End If
            End If

            Me.firstProjects = True
            Me.firstGroups = True
            Me.firstPuestos = True
            Me.firstRelationsUsers = True
            Me.firstUsers = True
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_Error_ClearObjects, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region

#Region "TablesTemp"
    ''' <summary>
    ''' The column names must stay equal to the designer FieldNames Migrate, Id, ConfigurationName,
    ''' CHK_NET, ProjectIdMinetra and Message, or the grid columns show nothing. The other columns
    ''' must equal the CLS_ProjectInfo property names, because both passes read them through NameOf.
    ''' Columns added without a type are String.
    ''' </summary>
    Private Sub SetColumnToDataTableCollectionProjects()
        Me.dtProjects = New DataTable
        Me.dtProjects.Columns.Add("Migrate", GetType(Boolean))
        Me.dtProjects.Columns.Add(NameOf(CLS_GROUP.IdGroup))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.ConfigurationName))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.ProjectKey))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.Id))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.CreationDate))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EbookDatabase))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EbookPassword))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EbookServer))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EbookUser))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EstuderDatabase))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EstuderPassword))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EstuderServer))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.EstuderUser))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.PasswordDatabase))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.PasswordPassword))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.PasswordServer))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.PasswordUser))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.MinetraDatabase))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.MinetraPassword))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.MinetraServer))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.MinetraUser))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.LicenseObjectId))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.LicenseSerial))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.Consecutivo))
        Me.dtProjects.Columns.Add(NameOf(CLS_ProjectInfo.Exe_Version))
        Me.dtProjects.Columns.Add("ProjectIdMinetra", GetType(Integer))
        Me.dtProjects.Columns.Add("CHK_NET", GetType(Integer))
        Me.dtProjects.Columns.Add("Message")
        Me.dtProjects.Columns.Add("MinetraResult")
        ' The primary key on Id makes Rows.Add throw ConstraintException for a second row with the
        ' same Id. dtTmpProjects is cloned from this table and inherits the key.
        Dim keys As DataColumn() = {Me.dtProjects.Columns(NameOf(CLS_ProjectInfo.Id))}
        Me.dtProjects.PrimaryKey = keys
    End Sub

    ''' <summary>
    ''' Appends one row per project to the existing dtProjects, building the table first if the
    ''' field is Nothing, and returns that same instance. On any exception it shows a message and
    ''' returns Nothing. Rows added before the failure stay in the table. A duplicate Id in the list
    ''' is one such failure.
    ''' </summary>
    Private Function ConverToDataTable(ByVal list As List(Of CLS_ProjectInfo)) As DataTable
        Try
            If Me.dtProjects Is Nothing Then
                SetColumnToDataTableCollectionProjects()
            End If
            For Each item As CLS_ProjectInfo In list
                Dim row As DataRow = Me.dtProjects.NewRow()
                ' A new row starts unchecked but checkable. ProjectIdMinetra and CHK_NET stay
                ' DBNull until MarkMigratedProjects or the passes write them.
                row("Migrate") = False
                row(NameOf(CLS_GROUP.IdGroup)) = 0
                row(NameOf(CLS_ProjectInfo.Id)) = item.Id
                row(NameOf(CLS_ProjectInfo.ProjectKey)) = item.ProjectKey
                row(NameOf(CLS_ProjectInfo.ConfigurationName)) = item.ConfigurationName
                row(NameOf(CLS_ProjectInfo.CreationDate)) = item.CreationDate
                row(NameOf(CLS_ProjectInfo.EbookDatabase)) = item.EbookDatabase
                row(NameOf(CLS_ProjectInfo.EbookPassword)) = item.EbookPassword
                row(NameOf(CLS_ProjectInfo.EbookServer)) = item.EbookServer
                row(NameOf(CLS_ProjectInfo.EbookUser)) = item.EbookUser
                row(NameOf(CLS_ProjectInfo.EstuderDatabase)) = item.EstuderDatabase
                row(NameOf(CLS_ProjectInfo.EstuderPassword)) = item.EstuderPassword
                row(NameOf(CLS_ProjectInfo.EstuderServer)) = item.EstuderServer
                row(NameOf(CLS_ProjectInfo.EstuderUser)) = item.EstuderUser
                row(NameOf(CLS_ProjectInfo.PasswordDatabase)) = item.PasswordDatabase
                row(NameOf(CLS_ProjectInfo.PasswordPassword)) = item.PasswordPassword
                row(NameOf(CLS_ProjectInfo.PasswordServer)) = item.PasswordServer
                row(NameOf(CLS_ProjectInfo.PasswordUser)) = item.PasswordUser
                row(NameOf(CLS_ProjectInfo.MinetraDatabase)) = item.MinetraDatabase
                row(NameOf(CLS_ProjectInfo.MinetraPassword)) = item.MinetraPassword
                row(NameOf(CLS_ProjectInfo.MinetraServer)) = item.MinetraServer
                row(NameOf(CLS_ProjectInfo.MinetraUser)) = item.MinetraUser
                row(NameOf(CLS_ProjectInfo.LicenseObjectId)) = item.LicenseObjectId
                row(NameOf(CLS_ProjectInfo.LicenseSerial)) = item.LicenseSerial
                row(NameOf(CLS_ProjectInfo.Consecutivo)) = item.Consecutivo
                row(NameOf(CLS_ProjectInfo.Exe_Version)) = item.Exe_Version
                row("ProjectIdMinetra") = DBNull.Value
                row("CHK_NET") = DBNull.Value
                row("Message") = String.Empty
                Me.dtProjects.Rows.Add(row)
            Next
            Return Me.dtProjects
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_ConverToDataTableError, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function


    ''' <summary>
    ''' Replaces dtTmpProducts with a new table whose columns are mostly String. The Id column is
    ''' String, so the Integer project id that LoadingImportProject_Producto writes is stored as
    ''' text.
    ''' </summary>
    Private Sub SetColumnToDataTableProducts()
        Me.dtTmpProducts = New DataTable
        Me.dtTmpProducts.Columns.Add("IdMinetra", GetType(Integer))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.Status), GetType(Integer))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProjectInfo.Id), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProjectInfo.ConfigurationName), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.Name), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.ClientId), GetType(Integer))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.FullName), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.Version), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.ProductDate), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.SerialKey), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.DaysToExpiration), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.NumberUsers), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.ExpirationDate), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.CreationDate), GetType(String))
        Me.dtTmpProducts.Columns.Add(NameOf(CLS_ProductoSatelliteInfo.SerialNumber), GetType(String))
    End Sub

    ''' <summary>
    ''' Adds one product row for each satellite whose ProgramCode names a licensed product. The row
    ''' starts with Status 0 and no IdMinetra until the second pass saves it. Rows built for
    ''' satellites with no match are discarded. An exception shows a message and stops the loop, and
    ''' the rows already added stay.
    ''' </summary>
    Private Sub LoadingImportProject_Producto(ByVal satellites As List(Of CLS_SatelliteInfo), ByVal idProject As Integer, ByVal configurationName As String)
        Try
            If Me.dtTmpProducts Is Nothing Then
                SetColumnToDataTableProducts()
            End If
            For Each satellite As CLS_SatelliteInfo In satellites
                Dim row As DataRow = Me.dtTmpProducts.NewRow()
                ' Only satellites whose ProgramCode matches the Name of a licensed product in
                ' _projectProducts get a row. Product is late bound, so its members are resolved at
                ' run time.
                Dim Product As Object = (From c In Me._projectProducts Where c.Name = satellite.ProgramCode).FirstOrDefault()
                If Product IsNot Nothing Then
                    row(NameOf(CLS_ProductoSatelliteInfo.Status)) = 0
                    row(NameOf(CLS_ProjectInfo.Id)) = idProject
                    row(NameOf(CLS_ProjectInfo.ConfigurationName)) = configurationName
                    row(NameOf(CLS_ProductoSatelliteInfo.Name)) = satellite.ProgramCode
                    row(NameOf(CLS_ProductoSatelliteInfo.FullName)) = Product.FullName
                    ' When the satellite has no Version, the resource text is stored instead of an
                    ' empty cell.
                    row(NameOf(CLS_ProductoSatelliteInfo.Version)) = If(String.IsNullOrEmpty(satellite.Version), My.Resources.Text_NoFound, satellite.Version)
                    row(NameOf(CLS_ProductoSatelliteInfo.ProductDate)) = Product.ProductDate
                    row(NameOf(CLS_ProductoSatelliteInfo.SerialKey)) = Product.SerialKey
                    row(NameOf(CLS_ProductoSatelliteInfo.DaysToExpiration)) = Product.DaysToExpiration
                    row(NameOf(CLS_ProductoSatelliteInfo.NumberUsers)) = Product.NumberUsers
                    ' The expiration date, serial number and creation date come from the
                    ' satellite. FullName, ProductDate, SerialKey, DaysToExpiration and
                    ' NumberUsers come from the licensed product.
                    row(NameOf(CLS_ProductoSatelliteInfo.ExpirationDate)) = satellite.ExpirationDate
                    row(NameOf(CLS_ProductoSatelliteInfo.SerialNumber)) = satellite.SerialKey
                    row(NameOf(CLS_ProductoSatelliteInfo.CreationDate)) = satellite.CreationDate
                    Me.dtTmpProducts.Rows.Add(row)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Text_Error_LoadProductsDataTable, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the bookkeeping columns before a table is cloned or imported. Only IdMinetra is
    ''' guarded. Adding IdLocal, ProjectId, ProjectName or IdDbMinetra a second time to the same
    ''' table throws DuplicateNameException, so each table may pass through here once. The remote
    ''' tables are fresh from each Get call, and the central users table only gets this when
    ''' firstUsers is set.
    ''' </summary>
    Private Sub AddRelationColumns(ByRef table As DataTable, ByVal includeProjectId As Boolean)
        table.Columns.Add("IdLocal")
        If includeProjectId Then
            table.Columns.Add("ProjectId", GetType(Integer))
        End If
        table.Columns.Add("ProjectName", GetType(String))
        table.Columns.Add("IdDbMinetra", GetType(Integer))
        If Not table.Columns.Contains("IdMinetra") Then
            table.Columns.Add("IdMinetra", GetType(Integer))
        End If
    End Sub

#Region "Groups"

    ''' <summary>
    ''' Sorts one project's remote groups. A group that no row matches in the central snapshot or in
    ''' the run's Local table is queued as new. A matched group is copied, with its matches, into
    ''' the reference table. A match whose first row has the reserved group name is dropped. Returns
    ''' True only when at least one match was copied.
    ''' </summary>
    Private Function LoadingImportProject_Groups(ByVal dtRemoteGroups As DataTable) As Boolean
        Dim resultImport As Boolean
        If dtRemoteGroups IsNot Nothing AndAlso dtRemoteGroups.Rows.Count > 0 Then

            Call AddRelationColumns(dtRemoteGroups, True)

            If Me.firstGroups Then
                Me.firstGroups = False
                ' The clones are taken after AddRelationColumns, so the run tables carry IdLocal,
                ' ProjectId, ProjectName, IdDbMinetra and IdMinetra. They come from the first
                ' project's table. ImportRow only fills columns whose names exist in the clone, so
                ' a column that only later projects return is dropped.
                Me.dtTmpGroupsLocal = dtRemoteGroups.Clone()
                Me.dtTmpGroups = dtRemoteGroups.Clone()
            End If

            For Each row As DataRow In dtRemoteGroups.Rows
                row("ProjectName") = Me.ProjectName
                row("ProjectId") = Me.ProjectId
                Dim items As String = String.Format(My.Resources.Text_GroupIdentify,
                                                     row(NameOf(CLS_GROUP.NombreGrupo)),
                                                     row(NameOf(CLS_GROUP.NumeroUsuarios)))
                ' The central snapshot is searched first, then the run's Local table. If projects
                ' A and B both have a group that no central row matches, A's copy is queued with
                ' IdLocal 1. B's copy then matches A's Local row and goes to dtTmpGroups as
                ' reference, so only A's copy is saved.
                Dim rowsFinds As DataRow() = Me.dtTmpGroupsSegDbMinetra.Select(items)
                If rowsFinds.Length = 0 Then
                    rowsFinds = Me.dtTmpGroupsLocal.Select(items)
                End If

                If rowsFinds.Length > 0 Then
                    ' When the first match has the reserved group name, neither the matches nor
                    ' the remote row are copied, and the remote group is not queued as new.
                    If Not rowsFinds(0)(NameOf(CLS_GROUP.NombreGrupo)) = My.Resources.Text_GroupReserved Then
                        For Each rowGroup As DataRow In rowsFinds
                            If rowsFinds(0).Table.TableName = CONFIG_CORP.DbMinetraDataBase Then
                                If Not Me.dtTmpGroupsSegDbMinetra.Columns.Contains("IdMinetra") Then
                                    Me.dtTmpGroupsSegDbMinetra.Columns.Add("IdMinetra", GetType(Integer))
                                    Me.dtTmpGroupsSegDbMinetra.Columns.Add("ProjectName", GetType(String))
                                End If
                                ' The marks are written onto the matched row in the central
                                ' snapshot itself, adding the two columns on first use, and
                                ' ImportRow then copies the marked row.
                                rowGroup("IdMinetra") = rowGroup(NameOf(CLS_GROUP.IdGroup))
                                rowGroup("ProjectName") = My.Resources.Text_Status_OnlyRef
                            Else
                                If Me.dtTmpGroupsLocal.Columns.Contains(NameOf(CLS_GROUP.IdGroup)) Then
                                    rowGroup("IdMinetra") = rowGroup(NameOf(CLS_GROUP.IdGroup))
                                    rowGroup("ProjectName") = My.Resources.Text_Status_OnlyRef
                                End If
                            End If

                            Me.dtTmpGroups.ImportRow(rowGroup)
                            resultImport = True
                        Next
                        ' The remote row is appended to the reference table after all of its
                        ' matches.
                        Me.dtTmpGroups.ImportRow(row)
                    End If
                Else
                    ' Unmatched groups get the next run-wide IdLocal and go to the Local table,
                    ' which is the only table the second pass saves groups from.
                    Me.groupIndex += 1
                    row("IdLocal") = Me.groupIndex
                    Me.dtTmpGroupsLocal.ImportRow(row)
                End If
            Next
        End If
        Return resultImport
    End Function

#End Region

#Region "Puestos"
    ''' <summary>
    ''' Follows the same central-then-Local search as the groups, with a filter built from
    ''' NombrePuesto alone. A match is copied only when its Active value differs from the remote
    ''' row's, and the reserved puesto name is dropped. Unmatched puestos are queued as new with the
    ''' next IdLocal.
    ''' </summary>
    Private Function LoadingImportProject_Puestos(ByVal dtPuestosRemotos As DataTable) As Boolean
        Dim resultImport As Boolean
        If dtPuestosRemotos IsNot Nothing AndAlso dtPuestosRemotos.Rows.Count > 0 Then

            AddRelationColumns(dtPuestosRemotos, True)
            If Me.firstPuestos Then
                Me.firstPuestos = False
                Me.dtTmpPuestosLocal = dtPuestosRemotos.Clone()
                Me.dtTmpPuestos = dtPuestosRemotos.Clone()
            End If

            For Each row As DataRow In dtPuestosRemotos.Rows
                row("ProjectName") = Me.ProjectName
                row("ProjectId") = Me.ProjectId
                Dim items As String = String.Format(My.Resources.Text_PuestoIdentify,
                                                     row(NameOf(CLS_PUESTO.NombrePuesto)))
                Dim rowsFinds As DataRow() = Me.dtTmpPuestosSegDbMinetra.Select(items)
                If rowsFinds.Length = 0 Then
                    rowsFinds = Me.dtTmpPuestosLocal.Select(items)
                End If

                If rowsFinds IsNot Nothing AndAlso rowsFinds.Length > 0 Then
                    ' When the Active values are equal, the remote puesto is neither copied nor
                    ' queued. The second pass saves nothing for it, and users resolve it by name
                    ' against the central or Local table.
                    If Not rowsFinds(0).Item(NameOf(CLS_PUESTO.Active)) = row(NameOf(CLS_PUESTO.Active)) Then

                        If Not rowsFinds(0)(NameOf(CLS_PUESTO.NombrePuesto)) = My.Resources.Text_PuestoReserved Then
                            For Each rowPuesto As DataRow In rowsFinds
                                If rowsFinds(0).Table.TableName = CONFIG_CORP.DbMinetraDataBase Then
                                    If Not Me.dtTmpPuestosSegDbMinetra.Columns.Contains("IdMinetra") Then
                                        Me.dtTmpPuestosSegDbMinetra.Columns.Add("IdMinetra", GetType(Integer))
                                        Me.dtTmpPuestosSegDbMinetra.Columns.Add("ProjectName", GetType(String))
                                    End If
                                    rowPuesto("IdMinetra") = rowPuesto(NameOf(CLS_PUESTO.IdPuesto))
                                    rowPuesto("ProjectName") = My.Resources.Text_Status_OnlyRef
                                Else
                                    If Me.dtTmpPuestosLocal.Columns.Contains(NameOf(CLS_PUESTO.IdPuesto)) Then
                                        rowPuesto("IdMinetra") = rowPuesto(NameOf(CLS_PUESTO.IdPuesto))
                                        rowPuesto("ProjectName") = My.Resources.Text_Status_OnlyRef
                                    End If
                                End If
                                Me.dtTmpPuestos.ImportRow(rowPuesto)
                                resultImport = True
                            Next
                            Me.dtTmpPuestos.ImportRow(row)
                        End If
                    End If
                Else
                    Me.puestoIndex += 1
                    row("IdLocal") = Me.puestoIndex
                    Me.dtTmpPuestosLocal.ImportRow(row)
                End If
            Next
        End If
        Return resultImport
    End Function

#End Region

#Region "Users"
    ''' <summary>
    ''' Adds untyped ProjectId and ProjectName columns to the freshly read relation table, stamps
    ''' every row with the current project and copies it into the run table. It returns no value, so
    ''' the result is False.
    ''' </summary>
    Private Function LoadingImportProject_Relations(ByVal dtSegDbMinetra As DataTable) As Boolean
        If dtSegDbMinetra IsNot Nothing AndAlso dtSegDbMinetra.Rows.Count > 0 Then
            dtSegDbMinetra.Columns.Add("ProjectId")
            dtSegDbMinetra.Columns.Add("ProjectName")
            If Me.firstRelationsUsers Then
                Me.firstRelationsUsers = False
                Me.dtTmpSegRelationsUsers = dtSegDbMinetra.Clone()
            End If
            For Each row As DataRow In dtSegDbMinetra.Rows
                row("ProjectName") = Me.ProjectName
                row("ProjectId") = Me.ProjectId
                Me.dtTmpSegRelationsUsers.ImportRow(row)
            Next

            ' Rows in the run table whose ProjectId is null are given the current project's id.
            For Each row As DataRow In Me.dtTmpSegRelationsUsers.Rows
                If row.Item("ProjectId") Is DBNull.Value Then
                    row.Item("ProjectId") = Me.ProjectId
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Sorts one project's remote users by Iniciales in the same central-then-Local way. Unmatched
    ''' users are queued with the next IdLocal. A match is copied as reference only when its name is
    ''' neither the admin nor the system name and its Email differs. Other matches are dropped.
    ''' </summary>
    Private Function LoadingImportProject_Users(ByVal dtRemoteUsers As DataTable) As Boolean
        Dim resultImport As Boolean
        If dtRemoteUsers IsNot Nothing AndAlso dtRemoteUsers.Rows.Count > 0 Then
            AddRelationColumns(dtRemoteUsers, True)
            Try
                If Me.firstUsers Then
                    Me.firstUsers = False
                    Me.dtTmpUsersLocal = dtRemoteUsers.Clone()
                    Me.dtTmpUsers = dtRemoteUsers.Clone()
                    ' The central users table gets the bookkeeping columns without ProjectId. This
                    ' happens once per run, guarded by firstUsers, because adding them twice would
                    ' throw.
                    AddRelationColumns(Me.dtTmpUsersSegDbMinetra, False)
                End If

                For Each row As DataRow In dtRemoteUsers.Rows
                    ' Runs once for each remote user, with that user's Iniciales, while CONFIG
                    ' still points at this project's Ebook connection. Nothing from it is kept
                    ' here.
                    Call New CLS_ProjectPermit().GetProjectPermitions(CStr(row(NameOf(CLS_USUARIO.Iniciales))))
                    row("ProjectName") = Me.ProjectName
                    row("ProjectId") = Me.ProjectId
                    ' The remote Email is lower-cased before it is compared with the matched row's
                    ' Email. The central and Local rows are not lower-cased here.
                    row("Email") = row("Email").ToString().ToLower()
                    Dim items As String = String.Format(My.Resources.Text_UserContains, row(NameOf(CLS_USUARIO.Iniciales)))
                    Dim rowsFinds As DataRow() = Me.dtTmpUsersSegDbMinetra.Select(items)
                    If rowsFinds.Length = 0 Then
                        rowsFinds = Me.dtTmpUsersLocal.Select(items)
                    End If

                    If rowsFinds IsNot Nothing AndAlso rowsFinds.Length > 0 Then
                        Dim userName As String = CStr(rowsFinds(0)(NameOf(CLS_USUARIO.Iniciales)))
                        ' A user with the same initials and the same Email as an existing one is
                        ' not imported again. One with a different Email is copied as reference
                        ' but is still not queued, so the second pass never imports it.
                        If Not (userName = My.Resources.Text_UserAdmin Or userName = My.Resources.Text_UserSystem) AndAlso Not rowsFinds(0)("Email") = row("Email") Then
                            For Each rowUser As DataRow In rowsFinds
                                If rowsFinds(0).Table.TableName = CONFIG_CORP.DbMinetraDataBase Then
                                    If Not Me.dtTmpUsersSegDbMinetra.Columns.Contains("IdMinetra") Then
                                        Me.dtTmpUsersSegDbMinetra.Columns.Add("IdMinetra", GetType(Integer))
                                        Me.dtTmpUsersSegDbMinetra.Columns.Add("ProjectName", GetType(String))
                                    End If
                                    rowUser("IdMinetra") = rowUser(NameOf(CLS_USUARIO.ID))
                                    rowUser("ProjectName") = My.Resources.Text_Status_OnlyRef
                                Else
                                    If Me.dtTmpUsersLocal.Columns.Contains(NameOf(CLS_USUARIO.ID)) Then
                                        rowUser("IdMinetra") = rowUser(NameOf(CLS_USUARIO.ID))
                                        rowUser("ProjectName") = My.Resources.Text_Status_OnlyRef
                                    End If
                                End If
                                Me.dtTmpUsers.ImportRow(rowUser)
                                resultImport = True
                            Next
                            Me.dtTmpUsers.ImportRow(row)
                        End If
                    Else
                        Me.userIndex += 1
                        row("IdLocal") = Me.userIndex
                        Me.dtTmpUsersLocal.ImportRow(row)
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(String.Format(My.Resources.Text_Error_LoadUsers, ex.Message), My.Resources.Text_ConfirmationRequired, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' After the message, the exception is thrown again to the per-project Catch in
                ' LoadingImportProject. The project is then reported as Fail and never queued.
                ' Groups and puestos already copied for it stay in the run tables, but the second
                ' pass ignores them because it selects by queued project ids.
                Throw
            End Try
        End If
        Return resultImport
    End Function

#End Region

#End Region

    ''' <summary>
    ''' The status handlers branch only on Projects and Products. Events for Groups, Puess and Users
    ''' move just the progress bar and description. The second pass sends them in the order
    ''' Projects, Groups, Puess, Users, Products, not in numeric order.
    ''' </summary>
    Public Enum StepProcess As Integer
        Projects = 0
        Puess = 1
        Groups = 2
        Users = 3
        Products = 4
    End Enum

    ''' <summary>
    ''' The first pass tags its status with Download and the second pass with Import. The handlers
    ''' in this class do not read this value.
    ''' </summary>
    Public Enum TypeProcess As Integer
        Download = 1
        Import = 2
    End Enum

End Class
End Namespace

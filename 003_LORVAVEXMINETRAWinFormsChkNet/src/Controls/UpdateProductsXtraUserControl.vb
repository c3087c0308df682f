' Shows projects and their products in a master-detail grid with license-expiry and update status,
' and loads the data on a background thread. LoadDataControl starts LoadData on a new thread.
' LoadData reports its progress by firing named steps (Show, Draw, Cancel, Error, Hide) through
' the shared CLS_BackgroundCallBack. DoGridCallBack reacts to each step: it shows or hides the
' splash, shows a message, or links the two tables and binds the grid. The project table, the
' product table and the DataSet that relates them are fields shared by the loading thread and the
' callback handler. The Load handler must run before LoadDataControl, because it creates the
' callback object and hooks DoGridCallBack.
Imports System.Threading
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace Controls
Partial Public Class UpdateProductsXtraUserControl
    Inherits DevExpress.XtraEditors.XtraUserControl


#Region "Members"

    ''' <summary>
    ''' Splash shown while LoadData runs; it is driven only by the Show and Hide steps in
    ''' DoGridCallBack.
    ''' </summary>
    Private _loadingDataControl As CTRL_LoadingSplash
    ''' <summary>
    ''' Carries step events from the loading thread to DoGridCallBack and exposes
    ''' CancellationPending, which LoadData checks when it fails.
    ''' </summary>
    Private _backgroundCallBack As CLS_BackgroundCallBack

    ''' <summary>
    ''' Placeholder project (master) table; LoadData replaces it with the fetched table but keeps
    ''' the name dtSource.
    ''' </summary>
    Private _dtSourceData As New DataTable With {.TableName = "dtSource"}
    Private _dtSourceDetail As New DataTable With {.TableName = "dtDetail"}
    ''' <summary>
    ''' Holds both tables so the Draw step can relate them; LoadData empties it before each reload.
    ''' </summary>
    Private _dataSet As New DataSet()

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub UpdatePlatform_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            _loadingDataControl = New CTRL_LoadingSplash(Me,
                                                         CTRL_LoadingSplash.eLoadingType.NoCallBack,
                                                         DevExpress.Utils.HorzAlignment.Center)

            _backgroundCallBack = New CLS_BackgroundCallBack
            ' Must be hooked before LoadDataControl runs, or the steps fired by LoadData reach no
            ' handler.
            AddHandler _backgroundCallBack.GralCallBack, AddressOf DoGridCallBack
            _dtSourceData.Columns.Add("StateProduct", GetType(Integer))
            _dtSourceDetail.Columns.Add("StartDateProduct", GetType(Integer))
            _dataSet.Tables.Add(_dtSourceData)
            _dataSet.Tables.Add(_dtSourceDetail)

            ' The project-level and product-level status columns get different combo variants; the
            ' second argument is the only difference between each pair.
            grccLicStatus.ColumnEdit = Funciones.GetStatusLicenseRepositoryItemImageComboBox(True, True)
            grcLicStatus.ColumnEdit = Funciones.GetStatusLicenseRepositoryItemImageComboBox(True, False)
            grccProductStatus.ColumnEdit = Funciones.GetStatusProductRepositoryItemImageComboBox(True, True)
            grccLicVersionRequired.ColumnEdit = Funciones.GetStatusProductRepositoryItemImageComboBox(True, False)

        Catch ex As Exception
            MessageBox.Show($"No fue posible Abrir el Aplicativo: {ex.Message}!",
                "ChkNet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Public Sub LoadDataControl()
        ' LoadData runs on its own thread; each call starts a fresh load that rebuilds both
        ' tables.
        _backgroundCallBack.RunMethod(New Thread(Sub() LoadData(_backgroundCallBack)))
    End Sub

    Private Sub DoGridCallBack(sender As Object, e As CLS_BackgroundResponse)

        Try

            ' StepCustom is the only thing routed on, so a step name not listed here is silently
            ' ignored.
            Select Case e.Response.StepCustom
                Case "Error"
                    MessageBox.Show($"No fue posible realizar la operación: {e.Response.MssgError}!",
                    "ChkNet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case "Cancel"
                    MessageBox.Show("La Consulta de la Informacion fue Cancelada por el Usuario!",
                    "ChkNet", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "Show"
                    _loadingDataControl.Show("Cargando Licencias...", "ChkNet")
                Case "Hide"
                    _loadingDataControl.Hide()
                Case "Draw"
                    ' Links each project's Serial to the products' SerialProduct so the grid can
                    ' show detail rows. The final False creates no constraints, so products
                    ' without a matching project do not raise errors. This works on repeated loads
                    ' only because LoadData clears Relations first; adding a second relation named
                    ' LicenseDetails would throw.
                    _dataSet.Relations.Add("LicenseDetails", _dtSourceData.Columns("Serial"), _dtSourceDetail.Columns("SerialProduct"), False)
                    GridControlProducts.DataSource = _dtSourceData
            End Select

        Catch ex As Exception
            MessageBox.Show($"No fue posible realizar la operación: {ex.Message}!",
                "ChkNet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    Private Sub LoadData(_backgroundCallBack As CLS_BackgroundCallBack)

        ' Window in days before a license end date in which a product counts as about to expire.
        Const SATDayExpire As Integer = 90

        Try
            _backgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Show"})
            Dim clsProjectBAL As New CLS_Project

            ' Relations are cleared before tables because a table cannot be removed while a
            ' relation still uses it. The tables are cleared so the new dtSource and dtDetail can
            ' be added without a duplicate-name error.
            _dataSet.Relations.Clear()
            _dataSet.Tables.Clear()

            _dtSourceData = GetProject()
            _dtSourceData.TableName = "dtSource"

            ' Fetched tables may lack the computed columns, so they are added as Integer before
            ' any status is written to them.
            If Not _dtSourceData.Columns.Contains("StateProduct") Then _
                _dtSourceData.Columns.Add("StateProduct", GetType(Integer))

            If Not _dtSourceData.Columns.Contains(grccLicStatus.FieldName) Then _
                _dtSourceData.Columns.Add(grccLicStatus.FieldName, GetType(Integer))


            _dtSourceDetail = GetProduct()
            _dtSourceDetail.TableName = "dtDetail"

            If Not _dtSourceDetail.Columns.Contains("StartDateProduct") Then _
                _dtSourceDetail.Columns.Add("StartDateProduct", GetType(Integer))

            If Not _dtSourceDetail.Columns.Contains(grcLicStatus.FieldName) Then _
                _dtSourceDetail.Columns.Add(grcLicStatus.FieldName, GetType(Integer))

            _dataSet.Tables.Add(_dtSourceData)
            _dataSet.Tables.Add(_dtSourceDetail)

            If _dtSourceDetail IsNot Nothing And _dtSourceDetail.Rows.Count > 0 Then

                'Calculo la imagen a visualizar para el estado investigaciones del producto
                Dim snap As DateTime

                Dim i As Integer

                ' Per-product status from the end date, with today as reference: end 10 days ago
                ' gives 3 (expired), end in 30 days gives 2 (within 90), end in 120 days gives 1
                ' (valid).
                For i = 0 To _dtSourceDetail.Rows.Count - 1
                    snap = CDate(_dtSourceDetail(i)(grccLicFechaFin.FieldName))
                    If snap < Date.Now.AddDays(SATDayExpire) Then
                        If (snap < Date.Now) Then
                            _dtSourceDetail(i)(grcLicStatus.FieldName) = 3
                        Else
                            _dtSourceDetail(i)(grcLicStatus.FieldName) = 2
                        End If
                    Else
                        _dtSourceDetail(i)(grcLicStatus.FieldName) = 1
                    End If
                Next
            End If

            For Each row As DataRow In _dtSourceData.Rows

                Dim proy = clsProjectBAL.GetEntityObject(row)
                ' Id is placed in the filter unquoted, so it is compared as a number against
                ' SerialProject.
                Dim productsDetailProject = _dtSourceDetail.Select($"SerialProject = {proy.Id}")

                If productsDetailProject IsNot Nothing And productsDetailProject.Length > 0 Then
                    ' Aggregates product statuses into the project status. Any 3 wins at once;
                    ' otherwise any 1 gives 1. Statuses {1,3} give 3 and {2,1} give 1, but {2,2}
                    ' leaves 0, because status 2 never changes licStatus.
                    Dim licStatus As Integer = 0
                    For Each lic As DataRow In productsDetailProject
                        If lic(grcLicStatus.FieldName) = 3 Then
                            licStatus = 3
                            Exit For
                        ElseIf lic(grcLicStatus.FieldName) = 1 Then
                            licStatus = 1
                        End If
                    Next

                    row.BeginEdit()
                    row(grccLicStatus.FieldName) = licStatus
                    row.EndEdit()
                End If
            Next

            ' Runs after the expiry pass and before Draw, so update status is in the tables when
            ' the grid binds.
            CalculateStatusByProjects()

            _backgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Draw"})
        Catch ex As Exception
            ' Any exception is reported as Cancel when a cancel was requested, otherwise as Error
            ' with its message.
            If _backgroundCallBack.CancellationPending Then
                _backgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Cancel"})
            Else
                _backgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Error",
                                                                                   .MssgError = $"No fue posible realizar la operación. {ex.Message}!"})
            End If
        Finally
            ' Always fires, so the splash closes even after an error or cancel.
            _backgroundCallBack.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "Hide"})
        End Try

    End Sub

    Public Sub OpenAssistantUpdate()

        If _dtSourceData IsNot Nothing AndAlso _dtSourceData.Rows.Count > 0 Then
            Dim selectedRowsGrid As Integer() = gridViewProducts.GetSelectedRows

            If selectedRowsGrid IsNot Nothing AndAlso selectedRowsGrid.Length > 0 Then
                Dim clsProjectRowsSelect As New List(Of Integer)

                'Obtener los cod. de proyecto a actualizar
                For Each row As Integer In selectedRowsGrid
                    ' Group rows have no data row behind them, so only data rows are mapped to
                    ' their index in the underlying table.
                    If Not gridViewProducts.IsGroupRow(row) Then
                        clsProjectRowsSelect.Add(gridViewProducts.GetDataSourceRowIndex(row))
                    End If
                Next

                If clsProjectRowsSelect.Count > 0 Then
                End If
            End If

        End If

    End Sub

#Region "Funciones"

    Private Function GetProject() As DataTable

        Try
            Dim clsProjectBAL As New CLS_Project
            ' Loads the projects tied to the configured license serial.
            Dim datatable = clsProjectBAL.GetProjectsTable(CONFIG.LicenseSerial)

            Return datatable
        Catch ex As Exception
            MessageBox.Show($"No fue posible consultar la informacion. {ex.Message}!",
                            "ChkNet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' On failure the user sees the message and Nothing is returned to LoadData.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' No return type is declared, so the result is an Object holding the products DataTable, or
    ''' Nothing after a failure.
    ''' </summary>
    Private Function GetProduct()

        Try
            Dim clsProduct As New CLS_ProductoSatelliteBAL
            Dim datatable = clsProduct.GetProductosTable()

            Return datatable
        Catch ex As Exception
            MessageBox.Show($"No fue posible consultar la informacion del producto. {ex.Message}!",
                            "ChkNet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End Try

    End Function

    Private Sub CalculateStatusByProjects()

        ' Sets each product's update status by comparing it with the satellites the project
        ' reports, then rolls those up into a project status.
        Dim clsProjectBAL As New CLS_Project
        Dim _projectSatellites As List(Of CLS_ProductoSatelliteInfo)

        Try
            If _dtSourceData IsNot Nothing AndAlso _dtSourceData.Rows.Count > 0 Then
                For Each row As DataRow In _dtSourceData.Rows

                    Dim proy = clsProjectBAL.GetEntityObject(row)
                    If proy Is Nothing Then Continue For

                    _projectSatellites = CLS_ProductsProcess.GetProducts(proy)
                    ' A null satellite list is treated as empty, so every product of that project
                    ' becomes UpdateAvailable.
                    If _projectSatellites Is Nothing Then _projectSatellites = New List(Of CLS_ProductoSatelliteInfo)

                    Dim licenseProjects() As DataRow = _dtSourceDetail.Select($"SerialProject = {proy.Id}")

                    If licenseProjects IsNot Nothing AndAlso licenseProjects.Length > 0 Then
                        For Each lic As DataRow In licenseProjects
                            ' Each product's name (in RevisionProject) must match a satellite of
                            ' the project, case-insensitively. If it doesn't, the product is
                            ' marked UpdateAvailable.
                            ' The match is checked against SatelliteRevision.
                            Dim satellite = _projectSatellites.Find(Function(x) x.Name.Equals(lic(grccLicVersionInstalada.FieldName).ToString(), StringComparison.OrdinalIgnoreCase))
                            ' Updated needs both a name match and a Version equal to the value in
                            ' the grccSatellite column; a missing satellite or a different version
                            ' gives UpdateAvailable.
                            If satellite IsNot Nothing AndAlso satellite.Version = lic(grccSatellite.FieldName) Then
                                lic(grccLicVersionRequired.FieldName) = Funciones.StatusProduct.Updated
                            Else
                                lic(grccLicVersionRequired.FieldName) = Funciones.StatusProduct.UpdateAvailable
                            End If
                        Next

                        ' A single UpdateAvailable product marks the whole project
                        ' UpdateAvailable. Projects with no product rows never reach this code and
                        ' keep their previous value.
                        Dim expireProduct As Boolean = False
                        For Each lic As DataRow In licenseProjects
                            If Not IsDBNull(lic(grccLicVersionRequired.FieldName)) AndAlso lic(grccLicVersionRequired.FieldName) = Funciones.StatusProduct.UpdateAvailable Then
                                expireProduct = True
                            End If
                        Next

                        row(grccProductStatus.FieldName) = If(expireProduct, Funciones.StatusProduct.UpdateAvailable, Funciones.StatusProduct.Updated)

                    End If

                Next
            End If
        Catch ex As Exception
            ' The error is shown but not rethrown, so LoadData still fires Draw with whatever
            ' statuses were set before the failure.
            MessageBox.Show($"No fue posible calcular el estado de los productos. {ex.Message}!",
                            "ChkNet", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub


#End Region
End Class
End Namespace

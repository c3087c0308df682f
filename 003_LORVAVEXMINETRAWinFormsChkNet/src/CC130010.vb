' Drives a wizard that picks a library category, then one of the current license's library
' licenses, then a library project. It fills a project-creation control from that choice and
' finally imports the library. The first two commit handlers call the license service with the
' selections from earlier pages and fill the next page's list or grid. The matching validating
' handlers hold the wizard on a page until something is selected. The service results are kept in
' fields so the selection-changed handlers can show descriptions by index. LicenseInfo must be set
' before the form loads, and the license's project limit is checked both at load and before the
' import page is accepted.
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraWizard
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Chk_Net.BusinessLayer

Public Class CC130010

    ''' <summary>
    ''' Categories from the service, in the same order as the category list box. A category's
    ''' position here plus one is used as its identifier in later service calls.
    ''' </summary>
    Private LibraryInfoList As List(Of LicenseService.CLS_LibraryInfo)
    ''' <summary>
    ''' Library licenses for the chosen category and current license. Its indexes match the license
    ''' list box because it is bound as that control's data source.
    ''' </summary>
    Private LibraryLicenseList As List(Of LicenseService.CLS_LibraryInfo)
    ''' <summary>
    ''' Created when the import page is committed, and used by ImportLibrarySimpleButton_Click, so
    ''' the import depends on that commit having run first.
    ''' </summary>
    Private ProjectBusinessLayer As LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project

    ''' <summary>
    ''' Must be set by the caller before the form loads. Load rejects a missing license or an Id of
    ''' zero or less, and later steps read its Id and SerialKey.
    ''' </summary>
    Public Property LicenseInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_LicenseInfo

    Public Sub New()

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Private Sub CC130010_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' bStart makes this loading run once. bEnableEvents is cleared while busy so that other
        ' handlers guarded by it do nothing until the Finally block restores it.
        If bStart = True Then
            bStart = False
            If bEnableEvents Then
                bEnableEvents = False
                Me.Cursor = Cursors.WaitCursor
                StatusMinetraXtraStatusBar.FormName = Me.Name
                StatusMinetraXtraStatusBar.UserName = String.Empty
                Try
                    SetProgramMessage(My.Resources.Chk_Net.CC130010_LoadingInfo)
                    Dim clsProxy = New LicenseService.Service
                    ' Filled before any item is added, because selecting an item raises
                    ' SelectedIndexChanged, which reads this list by index.
                    LibraryInfoList = clsProxy.ObtenCategoriasDeBibliotecas.ToList
                    Dim libraryCatalogControl As DevExpress.XtraEditors.ListBoxControl = Me.ListControlItemsListBoxControl
                    For Each libraryInfo In Me.LibraryInfoList
                        libraryCatalogControl.Items.Add(libraryInfo.Name)
                    Next
                    ' Raises SelectedIndexChanged, so the first category's description is shown at
                    ' once; that handler is not guarded by bEnableEvents.
                    libraryCatalogControl.SelectedIndex = 0
                    libraryCatalogControl = Nothing
                    SetProgramMessage(My.Resources.Chk_Net.CC130010_SettingLicenseInfo)
                    ' Categories are loaded even when no license is set. The exception then goes
                    ' to the Catch and its message box, and the limit check is skipped.
                    If LicenseInfo Is Nothing OrElse LicenseInfo.Id <= 0 Then
                        Throw New Exception(My.Resources.Chk_Net.CC130010_LicenseNoSelected)
                    Else
                        SetProgramMessage(My.Resources.Chk_Net.CC130010_EvaluatingLicenseLimit)
                        ' Throws when the project limit is reached, so that message reaches the
                        ' user through the same Catch.
                        Call CanCreateNewLibrary()
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format(My.Resources.Chk_Net.AppIBE0004, ex.Message))
                Finally
                    SetProgramMessage(String.Empty)
                    bEnableEvents = True
                    Me.Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub

    Private Sub ListControlItemsListBoxControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListControlItemsListBoxControl.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, which would fail as a list index.
        If ListControlItemsListBoxControl.SelectedIndex >= 0 Then
            Me.LibraryDescriptionLabelControl.Text = LibraryInfoList _
                                                        .Item(ListControlItemsListBoxControl.SelectedIndex).Description
        End If
    End Sub

    Private Sub ListControlItemsWizardPage_PageCommit(sender As Object, e As EventArgs) Handles ListControlItemsWizardPage.PageCommit
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage(My.Resources.Chk_Net.CC130010_LoadingInfo)
                Dim clsProxy = New LicenseService.Service
                ' Example: the third category in the list (index 2) is requested as category 3.
                Dim categoryIdentifier As Integer = ListControlItemsListBoxControl.SelectedIndex + 1
                LibraryLicenseList = clsProxy.ObtenLicenciasBibliotecas(categoryIdentifier, LicenseInfo.Id).ToList
                With ListControlLibraryLicenseInfoListBoxControl
                    .DataSource = LibraryLicenseList
                    .DisplayMember = "Description"
                    .ValueMember = "Id"
                    ' Binding the list and selecting the first entry raise SelectedIndexChanged,
                    ' which fills the license description label from LibraryLicenseList.
                    .SelectedIndex = 0
                End With
            Catch ex As Exception
                MessageBox.Show(String.Format(My.Resources.Chk_Net.AppIBE0003, ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ListControlLibraryLicenseInfoListBoxControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListControlLibraryLicenseInfoListBoxControl.SelectedIndexChanged
        If ListControlLibraryLicenseInfoListBoxControl.SelectedIndex >= 0 Then
            Me.LicenseDescriptionLabelControl.Text = Me.LibraryLicenseList(ListControlLibraryLicenseInfoListBoxControl.SelectedIndex).Description
        End If
    End Sub

    Private Sub ListControlLibraryLicenseInfoWizardPage_PageCommit(sender As Object, e As EventArgs) Handles ListControlLibraryLicenseInfoWizardPage.PageCommit

        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage(My.Resources.Chk_Net.CC130010_LoadingLibraryInfo)
                Dim categoryIdentifier As Integer = ListControlItemsListBoxControl.SelectedIndex + 1
                ' SelectedValue is the bound Id because ValueMember is "Id". With nothing
                ' selected, CInt(Nothing) gives 0, so the grid is left unchanged.
                Dim licenseIdentifier As Integer = CInt(ListControlLibraryLicenseInfoListBoxControl.SelectedValue)
                If licenseIdentifier > 0 Then
                    Dim proxyService As New LicenseService.Service
                    Dim libraryProjectList As List(Of LicenseService.CLS_ProjectInfo) = proxyService.ObtenProyectosBibliotecas(categoryIdentifier, licenseIdentifier).ToList
                    Me.MasterDetailGridControl.DataSource = libraryProjectList
                    Me.AdministrationGridView.BestFitColumns()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format(My.Resources.Chk_Net.AppIBE0005, ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Copies the current license and a new service proxy into the project-creation control and
    ''' unlocks it. It then proposes a project name from the focused grid row's description and
    ''' database names from the serial key.
    ''' </summary>
    Private Sub MasterDetailWizardPage_PageCommit(sender As Object, e As EventArgs) Handles MasterDetailWizardPage.PageCommit

        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                With Me.CreateProjectXtraUserControl
                    .LicenseInfo = LicenseInfo
                    .LicenseServiceProxy = New CLS_LicenseServiceProxy
                    .ReadOnly = False
                    ' Relies on a focused row; MasterDetailWizardPage_PageValidating refuses to
                    ' leave the page without one.
                    .ProjectNameTextEdit.Text = Me.AdministrationGridView.GetFocusedRowCellValue(Me.DescriptionGridColumn).ToString
                    .SuggestDatabaseNames(LicenseInfo.SerialKey)
                End With
            Catch ex As Exception
                MessageBox.Show(String.Format(My.Resources.Chk_Net.AppIBE0007, ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Each validating handler clears ErrorText on success, so a message from an earlier failed
    ''' attempt does not stay shown.
    ''' </summary>
    Private Sub ListControlItemsWizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles ListControlItemsWizardPage.PageValidating
        If Me.ListControlItemsListBoxControl.SelectedIndex < 0 Then
            e.ErrorText = My.Resources.Chk_Net.CC130010_NoLibraryCategorySelected
            e.Valid = False
            Return
        End If
        e.ErrorText = String.Empty
        e.Valid = True
    End Sub

    Private Sub ListControlLibraryLicenseInfoWizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles ListControlLibraryLicenseInfoWizardPage.PageValidating
        If Me.ListControlLibraryLicenseInfoListBoxControl.SelectedIndex < 0 Then
            e.ErrorText = My.Resources.Chk_Net.CC130010_NoLicenseSelected
            e.Valid = False
            Return
        End If
        e.ErrorText = String.Empty
        e.Valid = True
    End Sub

    Private Sub MasterDetailWizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles MasterDetailWizardPage.PageValidating
        If Me.AdministrationGridView.GetFocusedRow Is Nothing Then
            e.ErrorText = My.Resources.Chk_Net.CC130010_NoProjectSelected
            e.Valid = False
            Return
        End If
        e.ErrorText = String.Empty
        e.Valid = True
    End Sub

    Private Sub ImportLibraryWizardPage_PageCommit(sender As Object, e As EventArgs) Handles ImportLibraryWizardPage.PageCommit
        If bEnableEvents = True Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' A new instance is created on every commit of this page. The grid is bound to its
                ' progress table, which the import button refreshes after a successful import.
                ProjectBusinessLayer = New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                Me.LibraryProgressGridControl.DataSource = ProjectBusinessLayer.ImportLibraryProgressTable
                Me.LibraryProgressGridView.BestFitColumns()
            Catch ex As Exception
                MessageBox.Show(String.Format(My.Resources.Chk_Net.AppIBE0009, ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ImportLibraryWizardPage_PageValidating(sender As Object, e As WizardPageValidatingEventArgs) Handles ImportLibraryWizardPage.PageValidating
        Try
            SetProgramMessage(My.Resources.Chk_Net.CC130010_ValidatingProjectParameters)
            ' AndAlso skips the limit check when the configuration is invalid. CanCreateNewLibrary
            ' never returns False: a reached limit throws, and the Catch turns its message into
            ' ErrorText. The Else branch therefore runs only for an invalid configuration and
            ' leaves ErrorText as it was.
            If Me.CreateProjectXtraUserControl.ValidateActualConfiguration = True _
                AndAlso CanCreateNewLibrary() = True Then
                e.ErrorText = String.Empty
                e.Valid = True
            Else
                e.Valid = False
            End If
        Catch ex As Exception
            e.ErrorText = ex.Message
            e.Valid = False
        Finally
            SetProgramMessage(String.Empty)
        End Try
    End Sub

    Private Sub ImportLibrarySimpleButton_Click(sender As Object, e As EventArgs) Handles ImportLibrarySimpleButton.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' Passes the configuration gathered by the project-creation control and the state
                ' of its check item. The grid is refreshed and success reported only when
                ' ImportLibrary returns True; a False result shows nothing.
                If ProjectBusinessLayer.ImportLibrary(Me.CreateProjectXtraUserControl.GetProjectConfigurationObject,
                                                      Me.CreateProjectXtraUserControl.CreeteThisProjectOnServicesLockSerialLayoutControlItem.Checked) = True Then
                    Me.LibraryProgressGridControl.RefreshDataSource()
                    MessageBox.Show(My.Resources.Chk_Net.CC130010_LibraryImported, My.Resources.Chk_Net.AppName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format(My.Resources.Chk_Net.CC130010_ImportLibraryError, ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Asks the license service proxy whether the serial key may create another project. It returns
    ''' True or throws with the limit message, so each caller gets the reason through its own Catch
    ''' block.
    ''' </summary>
    Private Function CanCreateNewLibrary() As Boolean
        Dim licenseProxyBusinessLayer = New CLS_LicenseServiceProxy
        If licenseProxyBusinessLayer.CanCreateNewProject(LicenseInfo.SerialKey) = True Then
            Return True
        Else
            Throw New Exception(My.Resources.Chk_Net.CC130010_MaxNumberLibraryAchieved)
        End If
    End Function

End Class

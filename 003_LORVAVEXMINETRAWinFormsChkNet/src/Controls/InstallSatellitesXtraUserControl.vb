' Shows a grid of satellite products for a project and lets the user install, uninstall, license
' or open the web page of the focused row. On first load, when the system connection string is set
' and the database answers, rows are marked as installed and filled with serial keys from the
' satellite records. GetSearchSatelite must bind the grid first, because GetActualAssemblies does
' nothing while the data source is empty. Every click handler checks the shared IsFree flag,
' clears it on entry and sets it again in Finally, so a second click during a running action is
' ignored. Several methods reload the shared CONFIG from Project before reading it.
Imports LORVAVEX.MINETRA.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Data.GeneralTables
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Namespace Controls
Public Class InstallSatellitesXtraUserControl
    ''' <summary>
    ''' Makes sure the Load work runs only once, even if the Load event is raised again.
    ''' </summary>
    Private isFirstShow As Boolean = True
    ''' <summary>
    ''' Guard shared by the load routine and every click handler. It is False while one of them is
    ''' running and is set back to True in each Finally block.
    ''' </summary>
    Private IsFree As Boolean = True
    Public Property Project As CLS_ProjectInfo
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy
    ''' <summary>
    ''' Carga el estado de los satélites instalados
    ''' </summary>
    Private Sub GetSatellites(sender As Object, e As EventArgs) Handles Me.Load
        If isFirstShow Then
            ' Cleared before the work starts, so a failed first load is not tried again.
            isFirstShow = False
            If IsFree Then
                IsFree = False
                Cursor = Cursors.WaitCursor
                Try
                    ' The grid is marked only when the connection string is non-empty and the
                    ' database can be reached. Otherwise the grid keeps its unmarked state and no
                    ' error is shown.
                    If (Not String.IsNullOrEmpty(CONFIG.SystemConnectionString)) AndAlso SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString) Then
                        ' Installed flags are applied before serial keys. Both steps match grid
                        ' rows by program code.
                        GetActualAssemblies()
                        GetActualSerialKeys()
                    End If
                Catch ex As Exception
                    Dim msg = String.Format("xMsg0020' {0}", ex.Message)
                    CLS_EventLog.WriteToEventLog(msg, "Load Satellites", EventLogEntryType.[Error], "Chk_Net_v2.dll")
                    MessageBox.Show(msg)
                Finally
                    ' Clears the host form's status message whether or not loading succeeded.
                    ShowMessageSatellite(String.Empty)
                    IsFree = True
                    Cursor = Cursors.Default
                End Try
            End If
        End If
    End Sub
    Private Sub InstallAssemblySatellite(sender As Object, e As EventArgs) Handles RepositoryItemMemoEdit2.Click
        Dim pgr As xFrmProgress
        Dim msg As String
        Dim progressTable As ProgressTableDataTable
        Dim assemblyInstalled As Boolean

        ' A click that arrives while another action holds the guard is dropped silently.
        If IsFree Then
            IsFree = False
            pgr = Nothing
            Try
                If Not Project Is Nothing Then
                    If Not LdContent.GetFocusedRow Is Nothing Then
                        msg = String.Empty
                        ' Only a row that is not yet installed asks for a serial key. Installed
                        ' rows go straight to reinstallation with an empty key.
                        If Not LdContent.GetFocusedRowCellValue(LcInstalled) Then
                            Using frm = New xCNC250010 With {.LicenseServiceProxy = LicenseServiceProxy, .Text = String.Format("xMsg0024 '{0}'", LdContent.GetFocusedRowCellValue(LcProgramCode))}
                                frm.InstructionsLabelControl.Text = "xMsg0025"
                                frm.ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = CStr(LdContent.GetFocusedRowCellValue(LcProgramCode))
                                frm.ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = LdContent.GetFocusedRowCellValue(LcUrl).ToString
                                ' Cancelling the dialog returns at once. Finally still restores
                                ' the guard and clears the message.
                                If frm.ShowDialog(FindForm) = Windows.Forms.DialogResult.OK Then
                                    ' If the dialog returns OK but the key is not valid, msg stays
                                    ' empty. Installation then goes ahead without registering a
                                    ' key.
                                    If frm.ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then msg = frm.SerialKey
                                Else
                                    Return
                                End If
                            End Using
                        End If
                        ShowMessageSatellite(String.Format("xMsg0021{0}...", LdContent.GetFocusedRowCellValue(LcProgramCode)))
                        progressTable = New ProgressTableDataTable
                        ' One row is seeded into the table. The same table is passed to the
                        ' progress form and to InstallAssembly.
                        progressTable.Rows.Add(progressTable.NewProgressTableRow())
                        pgr = New xFrmProgress(progressTable)
                        pgr.Show(Me)
                        ' Lets the progress form paint before the blocking install call.
                        System.Windows.Forms.Application.DoEvents()
                        Dim assemblyError As String = String.Empty
                        ' Retry loop. For example, if InstallAssembly returns False or throws,
                        ' assemblyInstalled stays False and the user is asked Yes/No with the last
                        ' error text. Yes runs the install again; No leaves the loop.
                        Do
                            Try
                                assemblyInstalled = CLS_AppExtAssemblyInfo.InstallAssembly(Project, CStr(LdContent.GetFocusedRowCellValue(LcFileName)), progressTable)
                                ' The grid cell reflects the install result even when it is False.
                                ' The version cell is cleared after every attempt.
                                LdContent.SetFocusedRowCellValue(LcInstalled, assemblyInstalled)
                                LdContent.SetFocusedRowCellValue(LcVersion, String.Empty)
                                If assemblyInstalled Then
                                    If Not String.IsNullOrEmpty(msg) Then
                                        ' A license proxy is created and activated on demand when
                                        ' none was supplied.
                                        If LicenseServiceProxy Is Nothing Then
                                            LicenseServiceProxy = New CLS_LicenseServiceProxy
                                            LicenseServiceProxy.LicenseServiceActive()
                                        End If
                                        ' The key is registered with the license service first and
                                        ' then in the local satellite records. If either call
                                        ' throws, the loop's catch handles it.
                                        LicenseServiceProxy.RegisterSatelliteSerialKey(Project.Id, CStr(LdContent.GetFocusedRowCellValue(LcProgramCode)), msg)
                                        Dim bal = New CLS_SatelliteBAL
                                        bal.RegisterSatelliteSerialKey(CStr(LdContent.GetFocusedRowCellValue(LcProgramCode)), msg)
                                    End If
                                    ' Reloads the serial key column so the new key appears on the
                                    ' row.
                                    GetActualSerialKeys()
                                    LdContent.SetFocusedRowCellValue(LcManage, "xMsg0021")
                                    MessageBox.Show(String.Format("xMsg0026 '{0}'", LdContent.GetFocusedRowCellValue(LcProgramCode)), "xMsg0018", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                End If
                            Catch ex As Exception
                                assemblyError = ex.Message
                            End Try
                        Loop While Not assemblyInstalled AndAlso MessageBox.Show(String.Format("xMsg0023' {0}'{1}{2}", LdContent.GetFocusedRowCellValue(LcProgramCode), vbCrLf & vbCrLf & "xMsg0117:" & vbCrLf & vbCrLf, assemblyError), "xMsg0014", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                        ' The form is closed here and also disposed in Finally, including the
                        ' paths where an exception is thrown.
                        pgr.Close()
                    End If
                Else
                    MessageBox.Show("xMsg0005")
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                If Not pgr Is Nothing Then pgr.Dispose()
                ShowMessageSatellite(String.Empty)
                Cursor = Cursors.Default
                IsFree = True
            End Try
        End If
    End Sub
    Private Sub LinkSatellite(sender As Object, e As EventArgs) Handles RepositoryItemMemoEdit5.Click
        If IsFree Then
            IsFree = False
            Try
                If Not LdContent.GetFocusedRow Is Nothing Then
                    ' The page opens only when the row has a non-empty URL. Process.Start hands it
                    ' to the shell.
                    If Not String.IsNullOrEmpty(CStr(LdContent.GetFocusedRowCellValue(LcUrl))) Then
                        ShowMessageSatellite("xMsg0012")
                        Process.Start(LdContent.GetFocusedRowCellValue(LcUrl))
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ShowMessageSatellite(String.Empty)
                Cursor = Cursors.Default
                IsFree = True
            End Try
        End If
    End Sub

    Private Sub DownloadSatelliteKey(sender As Object, e As EventArgs) Handles RepositoryItemMemoEdit6.Click
        If IsFree Then
            IsFree = False
            Try
                Dim link As HyperLinkEdit = TryCast(sender, HyperLinkEdit)
                ' An empty hyperlink cell means there is nothing to manage, so the method leaves
                ' early. Finally still releases the guard. A sender of another type does not stop
                ' the method.
                If ((Not link Is Nothing) AndAlso String.IsNullOrEmpty(CStr(link.EditValue))) Then Exit Sub
                If Not Project Is Nothing Then
                    If Not LdContent.GetFocusedRow Is Nothing Then
                        Dim pathFileName As String = LdContent.GetFocusedRowCellValue(LcSerialKey).ToString.Trim
                        ShowMessageSatellite(String.Format("xMsg0018' {0}'", LdContent.GetFocusedRowCellValue(LcProgramCode)))
                        ' The license dialog gets the project id, program code, the shared proxy
                        ' and the product URL. The grid is refreshed only when the dialog returns
                        ' OK.
                        Using licenseProductUserControl = New xCNC240010
                            licenseProductUserControl.ProjectId = Project.Id
                            licenseProductUserControl.ProgramCode = CStr(LdContent.GetFocusedRowCellValue(LcProgramCode))
                            licenseProductUserControl.LicenseServiceProxy = LicenseServiceProxy
                            licenseProductUserControl.ProductUrl = CStr(LdContent.GetFocusedRowCellValue(LcUrl))
                            If licenseProductUserControl.ShowDialog(FindForm) = DialogResult.OK Then
                                GetActualSerialKeys()
                                LdContent.SetFocusedRowCellValue(LcManage, String.Empty)
                                MessageBox.Show("xMsg0019", "xMsg0016", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            End If
                        End Using
                    End If
                Else
                    MessageBox.Show("xMsg0005")
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ShowMessageSatellite(String.Empty)
                Cursor = Cursors.Default
                IsFree = True
            End Try
        End If
    End Sub

    Private Sub UnisntallAssemblySatellite(sender As Object, e As EventArgs) Handles RepositoryItemMemoEdit7.Click
        If IsFree Then
            IsFree = False
            Try
                Dim link As HyperLinkEdit = TryCast(sender, HyperLinkEdit)
                ' The same empty-link early exit as in DownloadSatelliteKey.
                If ((Not link Is Nothing) AndAlso String.IsNullOrEmpty(CStr(link.EditValue))) Then Exit Sub
                Dim satelliteSearch As String = CStr(LdContent.GetFocusedRowCellValue(LcProgramCode))
                ShowMessageSatellite("xMsg0013")
                ' Uninstalling is offered only when a satellite record exists for the focused
                ' program code, and only after the user confirms.
                If Not New CLS_SatelliteBAL().GetSatellite(satelliteSearch) Is Nothing Then
                    If MessageBox.Show(String.Format("xMsg0015" & vbCrLf & vbCrLf & "'{0}'", satelliteSearch), "xMsg0014", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ShowMessageSatellite(String.Format("xMsg0022 '{0}'", satelliteSearch))
                        ' If UninstallAssembly returns False, the method returns without
                        ' refreshing the grid.
                        If Not CLS_AppExtAssemblyInfo.UninstallAssembly(Project, CStr(LdContent.GetFocusedRowCellValue(LcFileName))) Then Return
                        ' Rebinds the grid to a fresh assembly list, then applies the installed
                        ' flags and serial keys again, because the new rows carry neither.
                        Me.GCContent.DataSource = CLS_AppExtAssemblyInfo.GetAssemblies
                        GetActualAssemblies()
                        GetActualSerialKeys()
                        MessageBox.Show("xMsg0017", "xMsg0018", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            Finally
                ShowMessageSatellite(String.Empty)
                Cursor = Cursors.Default
                IsFree = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Muestra un mensaje de progreso
    ''' </summary>
    Private Sub ShowMessageSatellite(ByVal msg As String)
        ' The message is shown only when the control sits on an eBookGeneralRibbonForm. Hosted
        ' anywhere else, the call does nothing.
        If TypeOf Me.FindForm Is eBookGeneralRibbonForm Then
            DirectCast(Me.FindForm, eBookGeneralRibbonForm).SetProgramMessage(msg)
        End If
    End Sub
    ''' <summary>
    ''' Obtiene la lista de satélites instalables
    ''' </summary>
    Public Sub GetSearchSatelite()
        Dim bal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        ' Replaces the shared CONFIG with the project's connection strings. The other loaders read
        ' it afterwards.
        If Not Project Is Nothing Then CONFIG = bal.GetConnectionStringsObject(Project)
        ' The products are loaded only once. A grid that already has a data source is left as it
        ' is, and nothing is bound unless UpdateTableProducts reports success.
        If GCContent.DataSource Is Nothing Then
            If Not Project Is Nothing AndAlso Classes.CLS_ProductsProcess.UpdateTableProducts(Project) Then
                GCContent.DataSource = Classes.CLS_ProductsProcess.getProductos
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marca los satélites instalados y su fecha de expiración
    ''' </summary>
    Public Sub GetActualAssemblies()
        Try
            Dim bal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            If Not Project Is Nothing Then CONFIG = bal.GetConnectionStringsObject(Project)
            ' Requires a configured system connection, a bound grid and a project. If any of these
            ' is missing, the method leaves the grid untouched.
            If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) AndAlso Not GCContent.DataSource Is Nothing AndAlso Not Project Is Nothing Then
                Dim content As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites
                If Not content Is Nothing AndAlso content.Count > 0 Then
                    For Each info In content
                        If Not info Is Nothing Then
                            For i As Integer = 0 To LdContent.RowCount - 1
                                ' Trimmed program codes are compared without regard to case. The
                                ' first matching row is marked installed, and the inner loop stops
                                ' there.
                                If String.Compare(LdContent.GetDataRow(i).Item(LcProgramCode.FieldName).ToString.Trim, info.ProgramCode.Trim.ToUpper, True) = 0 Then
                                    LdContent.SetRowCellValue(i, LcInstalled, True)
                                    ' A satellite with a serial key gets no expiration text. Only
                                    ' satellites without a key show their expiration date in the
                                    ' last-update column.
                                    If Not String.IsNullOrEmpty(info.SerialKey) Then Exit For
                                    LdContent.SetRowCellValue(i, LcLastUpdate, String.Format("xMsg0027 {0}", info.ExpirationDate.ToShortDateString))
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            ' Errors are shown to the user and not passed up to the caller, so the Load handler
            ' never sees them.
            MessageBox.Show(String.Format("xMsg0028" & vbCrLf & "{0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' obtiene y agrega las claves de los satélites
    ''' </summary>
    Public Sub GetActualSerialKeys()
        Dim bal As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
        If Not Project Is Nothing Then CONFIG = bal.GetConnectionStringsObject(Project)
        If CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty(CONFIG.SystemConnectionString) Then
            Dim listSatellites As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites
            If listSatellites IsNot Nothing AndAlso listSatellites.Count > 0 Then
                For Each info In listSatellites
                    For i As Integer = 0 To LdContent.RowCount - 1
                        Dim serialkey As String = info.SerialKey
                        ' A satellite with no key gets a placeholder message in place of a blank
                        ' cell.
                        If String.IsNullOrEmpty(serialkey) Then serialkey = "xMsg0029"
                        ' The row is matched by trimmed program code without regard to case. Only
                        ' the first matching row receives the key.
                        If String.Compare(LdContent.GetDataRow(i).Item(LcProgramCode.FieldName).ToString.Trim, info.ProgramCode.Trim, True) = 0 Then
                            LdContent.SetRowCellValue(i, LcSerialKey, serialkey)
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
    End Sub

End Class
End Namespace

Imports System.IO
Imports System.Xml
Imports Ionic.Zip
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Forms
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Controls
''' <summary>
''' Grid page that lists the available satellites and lets the user install, update, configure or
''' uninstall them. Each row's state is held in its LayoutView cells. Column1 holds the name,
''' Column3 the current version and Column9 the offered version. Column6 marks the row as installed,
''' Column18 flags a pending update and Column16 holds the serial key text. Every click handler
''' reads the focused row, calls the satellite business layer or a modal form, and then rewrites
''' those cells so the grid stays in step without a full reload.
''' </summary>
Public Class DownloadSatellitesXtraUserControl
    ''' <summary>
    ''' Makes the Load handler run LoadData only the first time the control is shown; later Load
    ''' events exit at once.
    ''' </summary>
    Dim boolFirstTimeShow As Boolean = True
    ''' <summary>
    ''' Re-entrancy guard shared by all click handlers and the background update callback. Each
    ''' handler exits if it is False, clears it on entry and restores it in Finally, so a second
    ''' click while one action is running is ignored.
    ''' </summary>
    Dim activeState As Boolean = True
    ''' <summary>
    ''' The three links are decrypted once, when the control is constructed. linkEsp becomes the
    ''' configuration form's ProductUrl, linkDownload is the update package and
    ''' linkChangeLogDownload is the file that holds the latest launcher version.
    ''' </summary>
    Dim linkEsp As String = CLS_Encryption.AES256_Decrypt("uVGPqCxyFuVk16Q3INOKuQ==")
    Dim linkDownload As String = CLS_Encryption.AES256_Decrypt("hLKYS8Y2koEajHa8ZXtXx5Ym7lk7YbQrgkrXxw/zqIHfPetPO/xDyT4/OhdBpVCzx9l8zQ0TvOGRQLp6IGS4Uw==")
    Dim linkChangeLogDownload As String = CLS_Encryption.AES256_Decrypt("hLKYS8Y2koEajHa8ZXtXxyrQqq0XVyzkrJIO2nJyDKXj+9LDswrVu1VvrIjLYgngCD99NYswWI1Q0LhpDY2JCQ==")
    Public UpdateSatelite As Boolean = False

    ''' <summary>
    ''' Created anew on each AplicarActualizaciones call; the worker thread and CheckCurrentUpdater
    ''' report every step through it.
    ''' </summary>
    Private CallBackBck As CLS_BackgroundCallBack
    ''' <summary>
    ''' Splash shown on START_PROCESS and hidden on ERROR_PROCESS or END_PROCESS by the callback
    ''' handler.
    ''' </summary>
    Private ctrlLoadingSplash As CTRL_LoadingSplash

    ''' <summary>
    ''' Most actions need it: a Nothing value shows a "no ProjectId" message, and the Get* methods
    ''' then keep the existing [GLOBAL].CONFIG instead of reloading it.
    ''' </summary>
    Public Property Project As CLS_ProjectInfo

    ''' <summary>
    ''' Passed to the serial key and configuration forms; the install handler creates and activates
    ''' one itself if it is still Nothing when a serial key must be registered.
    ''' </summary>
    Public Property LicenseServiceProxy As CLS_LicenseServiceProxy

    ''' <summary>
    ''' Loads the grid once, showing the wait cursor meanwhile. A failure is written to the event
    ''' log under source "Instalar o Actualizar Satelites" with id "44000" and is also shown to the
    ''' user.
    ''' </summary>
    Private Sub DownloadSatellitesXtraUserControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not boolFirstTimeShow Then Exit Sub

        boolFirstTimeShow = False
        If activeState Then
            activeState = False
            Me.Cursor = Cursors.WaitCursor
            Try
                LoadData()
            Catch ex As Exception
                Dim Message As String = String.Format("Se produjo un error al cargar los datos.{0}{0}Motivos: {1}", Environment.NewLine, ex.Message)
                CLS_EventLog.WriteToEventLog(Message, "Instalar o Actualizar Satelites",
                                             EventLogEntryType.Error, "44000")
                MessageBox.Show(Message)
            Finally
                ' The status bar message is cleared whether loading worked or not.
                SetProgramMessage(String.Empty)
                activeState = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Install/update click. For a row already installed (Column6) it acts only if an update is
    ''' flagged (Column18). Otherwise it optionally collects a serial key, runs the download form
    ''' and records the new installation locally, with the license service and, when configured, in
    ''' the corporate database.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEditInstall_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEditInstall.Click
        If Not activeState Then Exit Sub

        activeState = False

        Try
            If Project IsNot Nothing Then
                If LayoutView.GetFocusedRow IsNot Nothing Then
                    ' An installed row with no update flag falls through and does nothing.
                    If CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn6), Boolean) Then
                        If CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn18), Boolean) Then
                            Dim updated As Boolean = False
                            SetProgramMessage($"Actualizando satélite ""{LayoutView.GetFocusedRowCellValue(LayoutViewColumn1)}"".")
                            ' The Estuder row is updated by the background updater instead of a
                            ' dialog; updated stays False here, so the row cells are not touched
                            ' by the block below.
                            If LayoutView.GetFocusedRowCellValue(LayoutViewColumn1) = "Estuder" Then
                                AplicarActualizaciones()
                            Else
                                Dim satBAL As New CLS_SatelliteBAL
                                Dim satelliteName As String = CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1), String)
                                Dim satelliteData As CLS_SatelliteInfo = satBAL.GetSatellite(satelliteName)
                                Dim newVersion As String = CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn9), String)
                                Dim oldVersion As String = CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn3), String)
                                Dim onlyUpdateDlls As Boolean = String.Equals(newVersion, satelliteData.Version)
                                Using frmDll As New xCNC280010
                                    With frmDll
                                        .ProyectInfo = Project
                                        .SatelliteName = satelliteName
                                        .SatelliteVersion = newVersion
                                        .oldVersion = oldVersion
                                        .OnlyUpdateDlls = onlyUpdateDlls
                                        .ShowDialog()
                                        updated = .Result
                                    End With
                                End Using
                            End If
                            ' After a successful update the row no longer needs updating and its
                            ' current version becomes the offered one, matching what
                            ' RegisterSatellite stores.
                            If updated Then
                                LayoutView.SetFocusedRowCellValue(LayoutViewColumn18, Not updated)
                                LayoutView.SetFocusedRowCellValue(LayoutViewColumn11, String.Empty)
                                LayoutView.SetFocusedRowCellValue(LayoutViewColumn3, LayoutView.GetFocusedRowCellValue(LayoutViewColumn9))
                                Dim satBAL As New CLS_SatelliteBAL
                                Dim satelliteName As String = LayoutView.GetFocusedRowCellValue(LayoutViewColumn1)
                                Dim satVersion As String = LayoutView.GetFocusedRowCellValue(LayoutViewColumn9)
                                satBAL.RegisterSatellite(satelliteName, satVersion)
                            End If
                        End If
                    Else
                        ' Not installed: by default only the download is needed. An empty Column16
                        ' means GetActualSerialKeys found no local record for this satellite,
                        ' because registered satellites always get a key or a placeholder text
                        ' there. In that case a serial key is requested and a full install is
                        ' done.
                        Dim downloadOnlyNeeded As Boolean = True
                        Dim serialKey As String = String.Empty

                        Dim satelliteStatusId As String = LayoutView.GetFocusedRowCellValue(LayoutViewColumn16).ToString().Trim()
                        Dim satelliteName As String = CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1), String)
                        If String.IsNullOrEmpty(satelliteStatusId) Then
                            ' Estuder also needs CheckAuthorization to succeed. Exit Sub still
                            ' runs the Finally block, so activeState is restored.
                            If satelliteName.ToUpper().Equals("ESTUDER") AndAlso Not CheckAuthorization() Then
                                MessageBox.Show($"Su Licencia se ha Deshabilitado o Revocado{Environment.NewLine}{Environment.NewLine}Contacte al Administrador de Licencias", "Chk.Net", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            Else
                                downloadOnlyNeeded = False
                                Using frm As New xCNC250010 With {.LicenseServiceProxy = LicenseServiceProxy}
                                    frm.Text = $"Registro de serial key para ""{LayoutView.GetFocusedRowCellValue(LayoutViewColumn1)}"""
                                    With frm
                                        .InstructionsLabelControl.Text = "Ingrese los datos proporcionados por el Sistema Administrativo."
                                        .ValidateSatelliteSerialKeyXtraUserControl1.ProgramCode = satelliteName
                                        .ValidateSatelliteSerialKeyXtraUserControl1.ProductUrl = LayoutView.GetFocusedRowCellValue(LayoutViewColumn13).ToString()
                                        ' Cancelling aborts the install. Accepting with a key the
                                        ' control reports as invalid continues the install with no
                                        ' serial key, so nothing is sent to the license service
                                        ' later.
                                        If .ShowDialog(FindForm) = DialogResult.OK Then
                                            If .ValidateSatelliteSerialKeyXtraUserControl1.IsValid Then
                                                serialKey = .SerialKey
                                            End If
                                        Else
                                            Exit Sub
                                        End If
                                    End With
                                End Using
                            End If
                        End If

                        SetProgramMessage($"Instalando satélite ""{satelliteName}"".")
                        ' Lets the status bar repaint before the modal download form blocks the UI
                        ' thread.
                        Application.DoEvents()

                        Dim installed As Boolean
                        Using frmDonw As New xCNC270010
                            With frmDonw
                                .ProyectInfo = Project
                                .SatelliteName = satelliteName
                                .SatelliteVersion = LayoutView.GetFocusedRowCellValue(LayoutViewColumn9)
                                ' True when a serial key record already exists, so the form
                                ' downloads only; False after a serial key prompt, so it performs
                                ' a full install.
                                .OnlyUpdateDlls = downloadOnlyNeeded
                                .ShowDialog()
                                installed = .Result
                            End With
                        End Using
                        ' The row is marked installed, gets the offered version and is registered
                        ' locally before any serial key is stored, so the key is attached to an
                        ' existing satellite record.
                        If installed Then
                            LayoutView.SetFocusedRowCellValue(LayoutViewColumn6, installed)
                            LayoutView.SetFocusedRowCellValue(LayoutViewColumn11, String.Empty)
                            LayoutView.SetFocusedRowCellValue(LayoutViewColumn3, LayoutView.GetFocusedRowCellValue(LayoutViewColumn9))
                            Dim satBAL As New CLS_SatelliteBAL
                            satBAL.RegisterSatellite(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1), LayoutView.GetFocusedRowCellValue(LayoutViewColumn9))
                            ' A key is stored only if the dialog returned a valid one; the proxy
                            ' is created and activated on demand.
                            If Not String.IsNullOrEmpty(serialKey) Then
                                If LicenseServiceProxy Is Nothing Then
                                    LicenseServiceProxy = New CLS_LicenseServiceProxy()
                                    LicenseServiceProxy.LicenseServiceActive()
                                End If
                                LicenseServiceProxy.RegisterSatelliteSerialKey(Project.Id,
                                                                               LayoutView.GetFocusedRowCellValue(LayoutViewColumn1),
                                                                               serialKey)
                                satBAL.RegisterSatelliteSerialKey(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1), serialKey)
                            End If
                            ' Reloads the "My_MINETRA" corporate settings into
                            ' [GLOBAL].CONFIG_CORP. When a server is configured, copies the local
                            ' satellite's creation and expiration dates to the matching product
                            ' record in that database. Any failure here only writes a console
                            ' line, so the install still counts as done.
                            Try
                                Dim projCode As Integer = CInt([GLOBAL].CONFIG.ProjectCode)
                                Dim configCorp As CLS_ConfigCorp = [GLOBAL].CONFIG_CORP
                                configCorp = New CLS_ConfigCorp("My_MINETRA")
                                configCorp.Read()
                                [GLOBAL].CONFIG_CORP.DbMinetraDataBase = configCorp.DbMinetraDataBase
                                [GLOBAL].CONFIG_CORP.DbMinetraPassword = configCorp.DbMinetraPassword
                                [GLOBAL].CONFIG_CORP.DbMinetraServer = configCorp.DbMinetraServer
                                [GLOBAL].CONFIG_CORP.DbMinetraUser = configCorp.DbMinetraUser
                                If Not String.IsNullOrWhiteSpace([GLOBAL].CONFIG_CORP.DbMinetraServer) Then
                                    Dim ProductoSatelliteBAL As New CLS_ProductoSatelliteBAL
                                    Dim ProductoSatelliteInfo As CLS_ProductoSatelliteInfo =
                                        ProductoSatelliteBAL.GetEntityObjectByName(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1))
                                    Dim SatelliteInfo As CLS_SatelliteInfo = satBAL.GetSatellite(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1))
                                    ProductoSatelliteInfo.InstallationDate = SatelliteInfo.CreationDate
                                    ProductoSatelliteInfo.ExpirationDate = SatelliteInfo.ExpirationDate
                                    ProductoSatelliteBAL.SaveByNameDbMinetra(ProductoSatelliteInfo)
                                End If
                            Catch
                                Console.WriteLine("Work when BookMinetra, it don't fail!")
                            End Try
                            ' Refreshes Column16 for every registered satellite, so the new key or
                            ' the placeholder text shows at once.
                            GetActualSerialKeys()
                            LayoutView.SetFocusedRowCellValue(LayoutViewColumn8, "C:\")
                        End If
                    End If
                End If
            Else
                MessageBox.Show("No se pudo extraer un ProjectId de la base de datos.")
            End If
        Catch ex As Exception
            MessageBox.Show($"Se produjo un error al instalar el satélite.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}")
        Finally
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            activeState = True
        End Try
    End Sub

    ''' <summary>
    ''' Starts the Estuder update on a separate thread and returns immediately. The caller never
    ''' sees the outcome; all progress, the launch and errors arrive later through
    ''' CallBackBck_GralCallBack. Only setup errors thrown here are wrapped and rethrown.
    ''' </summary>
    Private Sub AplicarActualizaciones()
        Try
            CallBackBck = New CLS_BackgroundCallBack
            ctrlLoadingSplash = New CTRL_LoadingSplash(FindForm, CTRL_LoadingSplash.eLoadingType.WaitingProcess, DevExpress.Utils.HorzAlignment.Default)
            AddHandler CallBackBck.GralCallBack, AddressOf CallBackBck_GralCallBack
            CallBackBck.RunMethod(New Threading.Thread(Sub() AplicarActualizacionesAsync()))
        Catch ex As Exception
            Throw New Exception($"Se produjo al aplicar las actualizaciones del Sistema Estuder® para Windows.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches the worker's steps by StepCustom. START_PROCESS locks the control and shows the
    ''' splash; START_SPLASH_SCREEN updates its texts; RUN_PROGRAM launches Chk.Net.Windows.exe;
    ''' ERROR_PROCESS and END_PROCESS unlock the control. The worker's Finally always sends
    ''' END_PROCESS last, so the splash is hidden on both paths. Unknown steps are ignored.
    ''' </summary>
    Private Sub CallBackBck_GralCallBack(sender As Object, e As CLS_BackgroundResponse)
        Try
            Select Case e.Response.StepCustom
                Case "START_PROCESS"
                    activeState = False
                    Cursor = Cursors.WaitCursor
                    ctrlLoadingSplash.Show()
                Case "START_SPLASH_SCREEN"
                    ctrlLoadingSplash.SetCaption(e.Response.MssgGral)
                    ctrlLoadingSplash.SetDescription(e.Response.MssgDet)
                Case "RUN_PROGRAM"
                    EjecutarSistemaEstuder()
                Case "ERROR_PROCESS"
                    activeState = True
                    Cursor = Cursors.Default
                    ctrlLoadingSplash.Hide()
                    MessageBox.Show(e.Response.MssgGral, "Sistema Actualizado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Case "END_PROCESS"
                    activeState = True
                    Cursor = Cursors.Default
                    ctrlLoadingSplash.Hide()
            End Select
        Catch ex As Exception
            MessageBox.Show($"Se produjo un error al instalar o actualizar el Sistema Estuder® para Windows.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}", "Sistema Actualizado", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Worker body. It checks the Internet connection and reads the remote launcher version. Only
    ''' when the local Chk.Net.Windows.exe is older does it download the zip, extract it to an
    ''' "update" folder under %AppData%\Estuder\eBook\Chk.Net.Windows and move the files next to the
    ''' running program. It then asks for the launcher to be started. Exceptions become an
    ''' ERROR_PROCESS step instead of propagating.
    ''' </summary>
    Private Sub AplicarActualizacionesAsync()
        Dim aplicationDirectory As String = String.Empty
        Dim fileDownload As String = String.Empty
        Dim dirTmpUpdates As String = String.Empty
        Dim currentPath As String = String.Empty
        Dim currentVersion As Version = Nothing
        Dim launcherVersion As String = String.Empty

        Try
            CallBackBck.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "START_PROCESS"})
            CallBackBck.FireEvent(
                      New CLS_BackgroundResponseInfo With {.StepCustom = "START_SPLASH_SCREEN",
                                                    .MssgGral = "Preparando para la actualización",
                                                    .MssgDet = String.Empty})

            ' No connection aborts before any file is touched; the message reaches the user
            ' through ERROR_PROCESS.
            If Not CLS_ProductsProcess.IsConectedToInternet Then
                Throw New Exception("No se encontró una conexión a Internet.")
            End If

            aplicationDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Estuder", "eBook", "Chk.Net.Windows")
            dirTmpUpdates = Path.Combine(aplicationDirectory, "update")

            currentPath = Application.StartupPath
            fileDownload = Path.Combine(aplicationDirectory, "Chk_Net_Update.zip")
            currentVersion = CheckCurrentUpdater(aplicationDirectory, CallBackBck)
            launcherVersion = CLS_ProductsProcess.GetAssemblyVersion("Chk.Net.Windows.exe")

            If New Version(CStr(IIf(String.IsNullOrEmpty(launcherVersion), "0.0.0.1", launcherVersion.Trim()))) < currentVersion Then

                CallBackBck.FireEvent(
                    New CLS_BackgroundResponseInfo With {.StepCustom = "START_SPLASH_SCREEN",
                                          .MssgGral = "Descargando actualización.",
                                          .MssgDet = "Conectando con el servidor de actualizaciones."})
                ' Up to five download attempts. Every error is swallowed and retried. The splash
                ' shows the retry number, so the second attempt reads "Intento número 1".
                Dim triesNumber As Integer = 0
                Dim fileDownloaded As Boolean = False
                While triesNumber < 5 AndAlso Not fileDownloaded
                    Try
                        triesNumber += 1
                        ' Removes the file left by an earlier run or a failed attempt, so a
                        ' partial download is never extracted.
                        If File.Exists(fileDownload) Then
                            File.Delete(fileDownload)
                        End If
                        If triesNumber > 1 Then
                            CallBackBck.FireEvent(
                                        New CLS_BackgroundResponseInfo With {.StepCustom = "START_SPLASH_SCREEN",
                                                              .MssgGral =
                                                                  String.Format(
                                                                      "Intento número {0}",
                                                                      triesNumber - 1),
                                                              .MssgDet = "Conectando con el servidor de actualizaciones."})
                        End If
                        ' Uses a new WebClient with fixed network credentials for each attempt;
                        ' fileDownloaded is set only after DownloadFile returns.
                        With New Net.WebClient()
                            .Credentials =
                             New Net.NetworkCredential("updater", "<password>")
                            .DownloadFile(New Uri(linkDownload), fileDownload)
                        End With
                        fileDownloaded = True
                    Catch
                    End Try
                End While

                CallBackBck.FireEvent(
                    New CLS_BackgroundResponseInfo With {.StepCustom = "START_SPLASH_SCREEN",
                                          .MssgGral = "Preparando archivos para la actualización.",
                                          .MssgDet = String.Empty})

                ' After five failed attempts no file exists, and the thrown message ends up in
                ' ERROR_PROCESS.
                If File.Exists(fileDownload) Then
                    Using zipIo As ZipFile = ZipFile.Read(fileDownload)
                        ' Extraction overwrites anything left in the update folder by a previous
                        ' run.
                        zipIo.ExtractAll(dirTmpUpdates, ExtractExistingFileAction.OverwriteSilently)
                        zipIo.Dispose()
                    End Using
                Else
                    Throw New Exception("El paquete de las actualizaciones no se ha descargado.")
                End If

                CallBackBck.FireEvent(
                    New CLS_BackgroundResponseInfo With {.StepCustom = "START_SPLASH_SCREEN",
                                          .MssgGral = "Aplicando las actualizaciones.",
                                          .MssgDet = String.Empty})

                ' Only top-level files of the update folder are applied. Files whose name contains
                ' "chk.net.windows" (any case) replace the installed copy. Any other file is moved
                ' only if the program folder lacks it, otherwise the extracted copy is dropped.
                ' Example: Chk.Net.Windows.exe is replaced, while an existing Other.dll is kept
                ' unchanged.
                Dim dirControinfo As DirectoryInfo = New DirectoryInfo(dirTmpUpdates)
                For Each fileInfo As FileInfo In dirControinfo.GetFiles()
                    Dim filePath As String = Path.Combine(currentPath, fileInfo.Name)
                    If fileInfo.Name.ToLower().Contains("chk.net.windows") AndAlso File.Exists(filePath) Then
                        File.Delete(filePath)
                    End If
                    If Not File.Exists(filePath) Then
                        File.Move(fileInfo.FullName, filePath)
                    Else
                        File.Delete(fileInfo.FullName)
                    End If
                Next
                ' Deletes the update folder with everything still in it, including unprocessed
                ' subfolders.
                dirControinfo.Delete(True)
            End If

            ' Reached both after applying an update and when no update was needed, so the launcher
            ' always starts on success.
            CallBackBck.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "RUN_PROGRAM"})
        Catch ex As Exception
            CallBackBck.FireEvent(
                    New CLS_BackgroundResponseInfo With {.StepCustom = "ERROR_PROCESS",
                                          .MssgGral = ex.Message})
        Finally
            CallBackBck.FireEvent(New CLS_BackgroundResponseInfo With {.StepCustom = "END_PROCESS"})
        End Try

    End Sub

    Private Function CheckCurrentUpdater(directoryPath As String, ByRef callBack As CLS_BackgroundCallBack) As Version
        Dim currentVrs As Version
        Try
            callBack.FireEvent(
            New CLS_BackgroundResponseInfo With {.StepCustom = "START_SPLASH_SCREEN",
                                                  .MssgGral = "Actualización del Lanzador del Sistema",
                                                  .MssgDet = "Verificando archivos actualizador"})
            Dim triesNumber As Integer = 0
            Dim fileDownloaded As Boolean = False
            Dim fileUpdater As String = Path.Combine(directoryPath, "GETUPDATERNUMBER.TXT")
            While triesNumber < 5 AndAlso Not fileDownloaded
                Try
                    triesNumber += 1
                    ' Deletes the previous copy first, so a failed download cannot leave a stale
                    ' version in place.
                    If File.Exists(fileUpdater) Then File.Delete(fileUpdater)
                    If triesNumber > 1 Then
                        callBack.FireEvent(
                            New CLS_BackgroundResponseInfo With {.StepCustom = "START_SPLASH_SCREEN",
                                                  .MssgGral = $"Intento número {triesNumber - 1}",
                                                  .MssgDet = "No pudimos descargar el archivo necesario."})
                    End If
                    With New Net.WebClient()
                        .Credentials = New Net.NetworkCredential("updater", "<password>")
                        .DownloadFile(New Uri(linkChangeLogDownload), fileUpdater)
                    End With
                    fileDownloaded = True
                Catch
                End Try
            End While
            Dim cmdLauncherNumber As String = If(File.Exists(fileUpdater), File.ReadAllLines(fileUpdater)(0), "0.0.0.1")
            currentVrs = New Version(cmdLauncherNumber)
        Catch ex As Exception
            Throw New Exception($"Se produjo un error al descargar el actualizador de la aplicación.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}")
        End Try
        Return currentVrs
    End Function

    ''' <summary>
    ''' Starts Chk.Net.Windows.exe from the program folder. The only argument is the focused row's
    ''' offered version (Column9), read at the moment RUN_PROGRAM arrives. Disposing the Process
    ''' object in Finally releases only this object; the started program keeps running.
    ''' </summary>
    Private Sub EjecutarSistemaEstuder()
        Dim myProcess As New Process
        Try
            Dim processWinStartInfo = New FileInfo($"{Path.GetFullPath(Application.StartupPath)}\Chk.Net.Windows.exe")
            Dim processStartInfo = New ProcessStartInfo()

            processStartInfo.FileName = processWinStartInfo.ToString
            processStartInfo.WorkingDirectory = Environment.CurrentDirectory
            processStartInfo.Arguments = $"{LayoutView.GetFocusedRowCellValue(LayoutViewColumn9)}"

            myProcess.StartInfo = processStartInfo
            myProcess.StartInfo.UseShellExecute = False
            myProcess.StartInfo.RedirectStandardOutput = True

            myProcess.Start()
        Finally
            myProcess.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Asks the licensing web service about the configured license code. Any failure returns False:
    ''' an empty response, a service error (thrown and then caught below) or an invalid LicenseCode.
    ''' A response holding a "Table" table with a SERIAL_KEY column also returns False; any other
    ''' parsed response returns True.
    ''' </summary>
    Private Function CheckAuthorization() As Boolean
        Try
            Dim licenseCode As Integer = CInt([GLOBAL].CONFIG.LicenseCode)
            Dim soapClient As New CLS_WebService.SOAP("http://licensing.example/WebSite/Service.asmx")
            Dim request As New CLS_WebService.SOAP.WsRequestInfo()
            With request
                .SoapAction = "http://tempuri.org/UP_I_getProductoInfoArrayByLocalCode"
                .MethodName = "UP_I_getProductoInfoArrayByLocalCode"
                .Params = New Dictionary(Of String, String)
                .Params.Add("LOCAL_CODE", CStr(licenseCode))
            End With
            Dim response As CLS_WebService.SOAP.WsResponseInfo = soapClient.Invoke(request)
            If response Is Nothing OrElse String.IsNullOrWhiteSpace(response.ResponseString) Then
                Return False
            End If
            If response.ResponseExceptionInfo IsNot Nothing Then
                Throw New Exception(String.Format("Error en el servicio web ({0}): {1}", response.ResponseExceptionInfo.Status, response.ResponseExceptionInfo.Message))
            End If
            Using XmlCopy As New System.Data.DataSet()
                Using reader As New StringReader(response.ResponseString)
                    ' The reader rejects DTDs and resolves no external resources while the
                    ' response is loaded into the DataSet.
                    Using xmlReader As XmlReader = XmlReader.Create(reader, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing})
                        XmlCopy.ReadXml(xmlReader)
                    End Using
                End Using
                If XmlCopy IsNot Nothing AndAlso XmlCopy.Tables.Contains("Table") AndAlso XmlCopy.Tables("Table").Columns.Contains("SERIAL_KEY") Then
                    Return False
                End If
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows a notice and then opens the row's Column13 value through the shell, whatever kind of
    ''' path or link it holds; nothing happens for an empty value.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit3_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEdit3.Click
        If Not activeState Then Exit Sub

        activeState = False
        Try
            MessageBox.Show($"Se abrirá el archivo la ruta asignada al satélite.{Environment.NewLine}Si el archivo no existe se habilitarán las opciones.")
            If LayoutView.GetFocusedRow IsNot Nothing Then
                If Not String.IsNullOrEmpty(LayoutView.GetFocusedRowCellValue(LayoutViewColumn13)) Then
                    SetProgramMessage("Abriendo ruta asignada al satélite.")
                    Process.Start(LayoutView.GetFocusedRowCellValue(LayoutViewColumn13))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            activeState = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the configuration form for the focused satellite; an empty link cell on the clicked
    ''' editor ends the handler early, and Finally still resets the state.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEdit1_Click(sender As Object, e As EventArgs) Handles RepositoryItemHyperLinkEditRunLink.Click
        If Not activeState Then Exit Sub

        activeState = False
        Try
            Dim hyperLinkEditRunApp As DevExpress.XtraEditors.HyperLinkEdit = TryCast(sender, DevExpress.XtraEditors.HyperLinkEdit)
            If hyperLinkEditRunApp IsNot Nothing AndAlso String.IsNullOrEmpty(hyperLinkEditRunApp.EditValue) Then
                Exit Sub
            End If

            If Project IsNot Nothing Then
                If LayoutView.GetFocusedRow IsNot Nothing Then
                    Dim satelliteStatusId As String = LayoutView.GetFocusedRowCellValue(LayoutViewColumn16).ToString().Trim()

                    SetProgramMessage($"Iniciando el formulario de configuración para el satélite ""{LayoutView.GetFocusedRowCellValue(LayoutViewColumn1)}"".")
                    Dim frm As New xCNC240010 With {
                            .ProjectId = Project.Id,
                            .ProgramCode = CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1), String),
                            .LicenseServiceProxy = LicenseServiceProxy,
                            .ProductUrl = LayoutView.GetFocusedRowCellValue(LayoutViewColumn13)
                        }

                    ' The properties set in the initializer above are assigned again here, and
                    ' ProductUrl ends up as linkEsp rather than the row's Column13 value.
                    Using xfrm As xCNC240010 = frm
                        xfrm.ProjectId = Project.Id
                        xfrm.ProgramCode = CType(LayoutView.GetFocusedRowCellValue(LayoutViewColumn1), String)
                        xfrm.LicenseServiceProxy = LicenseServiceProxy
                        xfrm.ProductUrl = linkEsp
                        ' On OK the serial key column is refreshed and Column8 cleared; the user
                        ' is told a restart is needed for the change to take effect.
                        If xfrm.ShowDialog(FindForm) = DialogResult.OK Then
                            GetActualSerialKeys()
                            LayoutView.SetFocusedRowCellValue(LayoutViewColumn8, String.Empty)
                            MessageBox.Show("Para que la configuración tome efecto debe reiniciar el sistema.", "Chk.Net", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End Using
                End If
            Else
                MessageBox.Show("No se pudo extraer un ProjectId de la base de datos.")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            activeState = True
        End Try
    End Sub

    ''' <summary>
    ''' Uninstall click. It runs only if the satellite exists in the local store and the user
    ''' confirms the loss of its settings and serial key. After UnregisterSatellite the whole grid
    ''' is reloaded, so every cell reflects the new state.
    ''' </summary>
    Private Sub RepositoryItemHyperLinkEditVer_Click(sender As Object, e As EventArgs) Handles DescargarSatelite.Click
        If Not activeState Then Exit Sub

        activeState = False
        Try
            Dim hyperLinkEditVer As DevExpress.XtraEditors.HyperLinkEdit = TryCast(sender, DevExpress.XtraEditors.HyperLinkEdit)
            If hyperLinkEditVer IsNot Nothing AndAlso String.IsNullOrEmpty(hyperLinkEditVer.EditValue) Then
                Exit Sub
            End If

            Dim satName As String = LayoutView.GetFocusedRowCellValue(LayoutViewColumn1)
            SetProgramMessage("Buscando el satélite.")
            ' A satellite without a local record is skipped silently, with no message.
            Dim satBusinessObject As CLS_SatelliteInfo = (New CLS_SatelliteBAL).GetSatellite(satName)
            If satBusinessObject IsNot Nothing Then
                If MessageBox.Show($"Va a desinstalar el satélite ""{satName}"" se perderán las configuraciones y la serial key particular para este satélite.{Environment.NewLine}{Environment.NewLine}¿Desea continuar?", "Instalar o Actualizar Satélites", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    SetProgramMessage($"Eliminando el satélite ""{satName}"".")
                    If UnregisterSatellite(satBusinessObject) Then
                        LoadData()
                        MessageBox.Show("Se eliminó correctamente la serial key asociado al satélite.", "Instalar o Actualizar Satélites", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"Se produjo un error al eliminar la serial key asociado al satélite.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}", "Instalar o Actualizar Satélites", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            SetProgramMessage(String.Empty)
            Cursor = Cursors.Default
            activeState = True
        End Try
    End Sub

    ''' <summary>
    ''' Writes to the host form's status bar; does nothing when the control is not inside an
    ''' eBookGeneralRibbonForm.
    ''' </summary>
    Private Sub SetProgramMessage(message As String)
        Dim frm As eBookGeneralRibbonForm = TryCast(FindForm(), eBookGeneralRibbonForm)
        If frm IsNot Nothing Then frm.SetProgramMessage(message)
    End Sub

    ''' <summary>
    ''' Rebinds the grid to the product list and fills versions and serial keys, only when a system
    ''' connection string exists and the database answers. The order matters: both Get* calls read
    ''' the bound rows, and GetActualAssemblies needs DataSource set. Errors from
    ''' GetActualSerialKeys, which has no handler of its own, are shown here.
    ''' </summary>
    Public Sub LoadData()
        Try
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) AndAlso SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) Then
                GridControl.DataSource = CLS_ProductsProcess.getProductos()
                GetActualAssemblies()
                GetActualSerialKeys()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format($"Se montó al sincronizar la serial key con el satélite.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}&"))
        End Try
    End Sub

    ''' <summary>
    ''' Matches each locally registered satellite to its grid row by case-insensitive name and
    ''' writes the registered version to Column12. A row with an empty Column3 is left as not
    ''' installed. Otherwise the row is marked installed, gets a license expiry text when a key
    ''' exists, and is flagged in Column18 when Column3 is older than Column9. Only the first
    ''' matching row of each satellite is handled.
    ''' </summary>
    Public Sub GetActualAssemblies()
        Try
            Dim _
                projectDataBase As CLS_Project = New CLS_Project
            ' Reloads the global connection settings from the project before any query.
            If Project IsNot Nothing Then [GLOBAL].CONFIG = projectDataBase.GetConnectionStringsObject(Project)

            If [GLOBAL].CONFIG IsNot Nothing _
                AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) _
                AndAlso GridControl.DataSource IsNot Nothing AndAlso Project IsNot Nothing Then

                Dim satellites As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites
                If satellites IsNot Nothing AndAlso satellites.Count > 0 Then
                    For Each satelliteInfo As CLS_SatelliteInfo In satellites
                        If satelliteInfo IsNot Nothing Then
                            For I As Integer = 0 To LayoutView.RowCount - 1
                                If String.Compare(LayoutView.GetDataRow(I).Item(LayoutViewColumn1.FieldName).ToString().Trim().ToUpper(), satelliteInfo.ProgramCode.Trim().ToUpper(), True) = 0 Then
                                    LayoutView.SetRowCellValue(I, LayoutViewColumn12, satelliteInfo.Version)
                                    ' No current version means the product is listed but not
                                    ' installed, so it is not marked installed or checked for
                                    ' updates.
                                    If String.IsNullOrEmpty(LayoutView.GetDataRow(I).Item(LayoutViewColumn3.FieldName).ToString()) Then
                                        Exit For
                                    End If
                                    LayoutView.SetRowCellValue(I, LayoutViewColumn6, True)
                                    If Not String.IsNullOrEmpty(satelliteInfo.SerialKey) Then
                                        LayoutView.SetRowCellValue(I, LayoutViewColumn10, $"Licencia: {satelliteInfo.ExpirationDate.ToShortDateString()}")
                                    End If
                                    If String.Compare(LayoutView.GetDataRow(I).Item(LayoutViewColumn9.FieldName).ToString().Trim(), LayoutView.GetDataRow(I).Item(LayoutViewColumn3.FieldName).ToString().Trim(), True) = 0 Then
                                        Exit For
                                    Else
                                        Dim actualVersion As Version = New Version(LayoutView.GetDataRow(I).Item(LayoutViewColumn3.FieldName).ToString().Trim())
                                        Dim anteriorVrs As Version = New Version(LayoutView.GetDataRow(I).Item(LayoutViewColumn9.FieldName).ToString().Trim())
                                        If actualVersion < anteriorVrs Then
                                            LayoutView.SetRowCellValue(I, LayoutViewColumn18, True)
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

                ' Estuder is never in the satellite store, so its row is always marked installed
                ' and takes its version from CLS_ProductInfo. Its update check is skipped when the
                ' versions match or when either version cell is empty.
                For I As Integer = 0 To LayoutView.RowCount - 1
                    If String.Compare(LayoutView.GetDataRow(I).Item(LayoutViewColumn1.FieldName).ToString().Trim().ToUpper(), "Estuder".Trim().ToUpper(), True) = 0 Then
                        LayoutView.SetRowCellValue(I, LayoutViewColumn6, True)
                        Dim estuderVrs As String = New CLS_ProductInfo().GetEntityObject.EstuderVersion
                        LayoutView.SetRowCellValue(I, LayoutViewColumn12, estuderVrs)
                        If String.Compare(LayoutView.GetDataRow(I).Item(LayoutViewColumn9.FieldName).ToString().Trim(), LayoutView.GetDataRow(I).Item(LayoutViewColumn3.FieldName).ToString().Trim(), True) = 0 OrElse LayoutView.GetDataRow(I).Item(LayoutViewColumn9.FieldName).ToString() = String.Empty OrElse Not (LayoutView.GetDataRow(I).Item(LayoutViewColumn3.FieldName) <> String.Empty) Then
                            Exit For
                        Else
                            Dim actualVersion As Version = New Version(LayoutView.GetDataRow(I).Item(LayoutViewColumn3.FieldName).ToString().Trim())
                            Dim anteriorVrs As Version = New Version(LayoutView.GetDataRow(I).Item(LayoutViewColumn9.FieldName).ToString().Trim())
                            If actualVersion < anteriorVrs Then
                                LayoutView.SetRowCellValue(I, LayoutViewColumn18, True)
                            End If
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show($"Se produjo un error al obtener las versiones actuales.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}")
        End Try
    End Sub

    ''' <summary>
    ''' Sets the update flag (Column18) on every row whose name matches a locally registered
    ''' satellite, without comparing versions; errors are reported in a message box.
    ''' </summary>
    Public Sub GetActualSatelites()
        Try
            Dim projectDataBase As CLS_Project = New CLS_Project
            If Project IsNot Nothing Then [GLOBAL].CONFIG = projectDataBase.GetConnectionStringsObject(Project)

            If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) AndAlso GridControl.DataSource IsNot Nothing AndAlso Project IsNot Nothing Then
                Dim satellites As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites()
                If satellites IsNot Nothing AndAlso satellites.Count > 0 Then
                    For Each satelliteInfo As CLS_SatelliteInfo In satellites
                        If satelliteInfo IsNot Nothing Then
                            For I As Integer = 0 To LayoutView.RowCount - 1
                                If String.Compare(LayoutView.GetDataRow(I).Item(LayoutViewColumn1.FieldName).ToString().Trim(), satelliteInfo.ProgramCode.Trim().ToUpper(), True) = 0 Then
                                    LayoutView.SetRowCellValue(I, LayoutViewColumn18, True)
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show($"Se produció un error al actualizar las serial key.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}")
        End Try
    End Sub


    ''' <summary>
    ''' Writes each registered satellite's serial key, or a "no serial key" text when it has none,
    ''' into Column16 of its matching row. Rows of unregistered products keep their value, which the
    ''' install handler relies on. Exceptions are not caught here and go to the caller.
    ''' </summary>
    Public Sub GetActualSerialKeys()
        Dim projectDataBase As CLS_Project = New CLS_Project
        If Project IsNot Nothing Then [GLOBAL].CONFIG = projectDataBase.GetConnectionStringsObject(Project)

        If [GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Dim satellites As List(Of CLS_SatelliteInfo) = New CLS_SatelliteBAL().GetSatellites()
            If satellites IsNot Nothing AndAlso satellites.Count > 0 Then
                For Each satelliteInfo As CLS_SatelliteInfo In satellites
                    For I As Integer = 0 To LayoutView.RowCount - 1
                        Dim serialKeyStr As String = satelliteInfo.SerialKey
                        If String.IsNullOrEmpty(serialKeyStr) Then serialKeyStr = "No se encuentra la serial key asociada a este satélite."
                        If String.Compare(LayoutView.GetDataRow(I).Item(LayoutViewColumn1.FieldName).ToString().Trim(), satelliteInfo.ProgramCode.Trim(), True) = 0 Then
                            LayoutView.SetRowCellValue(I, LayoutViewColumn16, serialKeyStr)
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes a satellite in a fixed order: its menus, the option type fix-up, its assembly
    ''' information and its local record. It then tries to unregister it remotely and finally
    ''' deletes its DLL files. It either returns True or throws a wrapped exception; it never
    ''' returns False.
    ''' </summary>
    Private Function UnregisterSatellite(satelliteObject As CLS_SatelliteInfo) As Boolean
        Try
            Dim menusLocalsBal As New CLS_MENU
            menusLocalsBal.DeleteSatelliteMenu(satelliteObject.ProgramCode)

            'Se actualiza el código del option type
            Dim clientConfiBal As New CLS_ClientConfiguration()
            Dim optionType As Integer = clientConfiBal.GetOptionType()
            ' The option type is updated only when it is positive and GetIdNIVMEN00 returns 0 for
            ' it after the menus were deleted.
            If (optionType > 0 AndAlso menusLocalsBal.GetIdNIVMEN00(optionType) = 0) Then
                clientConfiBal.UpdateOptionTypeId()
            End If

            Dim appExtAssemblyBookConfigBal As New CLS_AppExtAssemblyBookConfig
            appExtAssemblyBookConfigBal.DeleteAssemblyInformation(satelliteObject.ProgramCode)
            Dim satelliteBAL As New CLS_SatelliteBAL
            satelliteBAL.UnregisterSatellite(satelliteObject.ProgramCode)
            ' Remote unregistration is best effort: any failure is ignored, including a Nothing
            ' Project or an unreachable license service, so the local removal stands.
            Try
                Dim proxy As New CLS_LicenseServiceProxy
                proxy.LicenseServiceActive()
                proxy.UnregisterSatellite(Project.Id, satelliteObject.ProgramCode)
            Catch
            End Try

            Dim serlistSatelite As List(Of CLS_ProductsDLL.SateliteInfo) = CLS_ProductsDLL.LoadXML()

            ' When the DLL list contains an Estuder entry, each DLL of this satellite is deleted
            ' only if no other satellite lists the same file. Example: if A and B both list
            ' Common.dll, uninstalling A keeps Common.dll but deletes A's other DLLs. The
            ' satellite's entries are then removed and the list is saved.
            If serlistSatelite IsNot Nothing AndAlso serlistSatelite.Any(Function(x) x.NameSatelite = "Estuder") Then
                Dim satelliteDlls As List(Of CLS_ProductsDLL.SateliteInfo) = serlistSatelite.FindAll(Function(x As CLS_ProductsDLL.SateliteInfo) x.NameSatelite = satelliteObject.ProgramCode)

                For Each item As CLS_ProductsDLL.SateliteInfo In satelliteDlls
                    Dim existOhtSatelite As Boolean = serlistSatelite.Find(Function(x As CLS_ProductsDLL.SateliteInfo) x.NameSatelite <> satelliteObject.ProgramCode AndAlso x.NameDll = item.NameDll) IsNot Nothing

                    If Not existOhtSatelite Then
                        Dim pathFile As String = String.Format("{0}\{1}", Application.StartupPath, item.NameDll)
                        If File.Exists(pathFile) Then File.Delete(pathFile)
                    End If
                Next
                serlistSatelite.RemoveAll(Function(x As CLS_ProductsDLL.SateliteInfo) x.NameSatelite = satelliteObject.ProgramCode)
                CLS_ProductsDLL.SaveXML(serlistSatelite)

            Else
                ' Without such a list, the web service is asked to delete the product. If the
                ' machine is offline or the call returns False, <ProgramCode>.DLL is removed from
                ' the program folder instead.
                If Not (CLS_ProductsProcess.IsConectedToInternet AndAlso CLS_ProductsProcess.DeleteProductoByWs(satelliteObject.ProgramCode, satelliteObject.Version, String.Empty)) Then
                    Dim pathFile As String = $"{Application.StartupPath}\{satelliteObject.ProgramCode}.DLL"
                    If File.Exists(pathFile) Then File.Delete(pathFile)
                End If
            End If

            Return True

        Catch ex As Exception
            Throw New Exception($"Se produjo un error DE software al eliminar el satélite.{Environment.NewLine}{Environment.NewLine}Motivos: {ex.Message}")
        End Try
    End Function

End Class
End Namespace

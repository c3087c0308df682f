Imports System.IO
Imports System.IO.Pipes
Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports Ionic.Zip
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BackgroundTask

Namespace Classes
    ''' <summary>
    ''' Runs the per-satellite pipelines. Each requirement check, download, install or update
    ''' creates a fresh CLS_Processes and calls its steps in a fixed order. Each step reports its
    ''' own error and starts its own rollback before returning False, so these methods just stop at
    ''' the first False. Progress reaches listeners only through CallBack. The plural methods frame
    ''' a run with a Begin event, then End or Error, then Finalize.
    ''' </summary>
    Public Class CLS_SatelliteInstaller
        Public Property ProductsList As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo)
        Public Property SatelliteName As String
        Public Property SatelliteVersion As String
        Public Property KeepDownloadedFile As Boolean
        ''' <summary>
        ''' Handed to every CLS_Processes created here; those instances fire verification and step
        ''' events through it, and PostCallbackString uses it for the framing events.
        ''' </summary>
        Public Property CallBack As CLS_BackgroundCallBack
        Public Property ProjectsList As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo)
        ''' <summary>
        ''' Collects the installation record that FindSatellite resolved for each downloaded or
        ''' installed satellite, so the project-based UpdateSatellite can reuse it instead of
        ''' looking it up again; entries are only ever added here.
        ''' </summary>
        Public Property Installations As List(Of Chk_Net.ProductsService.CLS_InstalacionInfo) = New List(Of Chk_Net.ProductsService.CLS_InstalacionInfo)
        ''' <summary>
        ''' Project handed to CLS_Processes in the product-based install and update paths; BackupDB
        ''' and ExecuteCHK need it to reach the project's databases.
        ''' </summary>
        Public Property ProyectINFOInstall As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

        ''' <summary>
        ''' Set at the end of a successful install or update; nothing here sets it back to False, so
        ''' a reused instance keeps a True from an earlier run.
        ''' </summary>
        Public Property installComplete As Boolean
        ''' <summary>
        ''' Becomes True only when VerifyRequirementInstall passes all five checks; like
        ''' installComplete it is not cleared here.
        ''' </summary>
        Public Property VerifyComplete As Boolean

        ' Si es proceso de instalación no respalda; si es proceso de actualización respalda
        Public Property isInstallProcess As Boolean

        ' Solo actualiza las DLLs, sin ejecutar el CHK
        Public Property OnlyUpdateDlls As Boolean

        ' Espacio requerido para el respaldo
        Public Property backupSize As Double

        ' Determina si se hace o no backup
        Public Property doBackup As Boolean = True

        ''' <summary>
        ''' Runs the connection, folder permission and disk space checks, stopping at the first that
        ''' fails, then asks for backup permission. The permission result is not tested here because
        ''' BackupPermission stores it on each project's BackupPermission flag, which
        ''' UpdateSatellite reads later. Exceptions are swallowed, so a failure is visible only
        ''' through the verification events each check fires.
        ''' </summary>
        Public Sub VerifyRequirement(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
            Try

                ' doBackup is passed on so DiskSpace can skip the space check when no database
                ' backup is wanted.
                Dim _Processes As New CLS_Processes With {.CallBack = Me.CallBack, .doBackup = Me.doBackup}
                If Not _Processes.CheckConnection Then Exit Sub

                If Not _Processes.DiskPermission Then Exit Sub

                ' Both branches call DiskSpace; passing Nothing makes it size a single backup
                ' instead of summing one per project.
                If Not If(ListProjectInfo Is Nothing, _Processes.DiskSpace(Nothing), _Processes.DiskSpace(ListProjectInfo)) Then Exit Sub

                ' Permiso para actualizar los Proyectos
                _Processes.BackupPermission(ListProjectInfo)

            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Wraps VerifyRequirement with Begin and End events. VerifyRequirement swallows its own
        ''' exceptions, so ErrorVerification can only come from the event posts themselves.
        ''' FinalizeVerification fires in every case.
        ''' </summary>
        Public Sub VerifyRequirements(ProjectsList As List(Of CLS_ProjectInfo))
            Try
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.BeginVerification, Nothing)

                VerifyRequirement(ProjectsList)

                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.EndVerification, Nothing)

            Catch ex As Exception
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.ErrorVerification, ex.Message)
            Finally
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.FinalizeVerification, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Downloads and swaps in a new version of one satellite without touching any database or
        ''' running the CHK. The steps are: find, download, close running copies, back up the
        ''' current files, zip the backup, then unpack and move the new files. KeepDownloadedFile is
        ''' not passed to CLS_Processes here, so its rollback deletes the downloaded archive. The
        ''' outer KeepDownloadedFile only decides whether DeleteZip runs after success.
        ''' </summary>
        Public Sub DownloadSatellite(ProductInfo As CLS_ProductInfo)
            Try
                ' OldVersion selects the installed files to back up and names the backup zip;
                ' NewVersion names the download and selects the installation record.
                Dim _Processes As New CLS_Processes With {.CallBack = Me.CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion}

                ' Initialize Class
                _Processes.Initialize()

                ' 1) Buscar satelite
                If Not _Processes.FindSatellite(True) Then Exit Sub

                ' Recorded right after FindSatellite so the record is kept even if a later step
                ' fails; the project-based UpdateSatellite matches these entries by product name
                ' and new version.
                Installations.Add(_Processes.InstalacionInfo)

                '   2) Descargar satelite
                If Not _Processes.DownloadVersion Then Exit Sub

                '   3) Cerrar proceso
                If Not _Processes.KillProcess Then Exit Sub

                '   4) Respaldando versión actual
                If Not _Processes.BackCurrentVersion Then Exit Sub

                '   5) Comprimir archivos respaldados
                If Not _Processes.CompressBackupFiles Then Exit Sub

                '   7) Descomprimir nueva version
                If Not _Processes.unZipFile() Then Exit Sub

                '   8) Mover archivos
                If Not _Processes.MoveFiles() Then Exit Sub

                ' Revisar si mantenemos el archivo original o el Zip para futuros usos
                If Not Me.KeepDownloadedFile Then _Processes.DeleteZip()

            Catch ex As Exception
                ' Every step reports and rolls back its own failures, so this only sees exceptions
                ' raised outside the steps themselves.
                Console.WriteLine(String.Format("ERROR WARNING. No se ha encontrado o no se pudo descargar el Chk_Net. No puede continuar. Motivo: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Downloads each product in turn. DownloadSatellite returns early or catches internally,
        ''' so a failed product does not stop the loop from continuing with the next.
        ''' </summary>
        Public Sub DownloadSatellites(ProductsList As List(Of CLS_ProductInfo))
            Try
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.BeginVerification, Nothing)

                ' A Nothing list makes the For Each throw, which reaches the Catch and is reported
                ' as an ErrorVerification event.
                For Each _Product As CLS_ProductInfo In ProductsList
                    DownloadSatellite(_Product)
                Next

                ' Signals the end of the product pass; FinalizeVerification still follows from the
                ' Finally block.
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.EndProductUpdate, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.ErrorVerification, ex.Message)
            Finally
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.FinalizeVerification, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Applies already downloaded versions to one project. It rewrites the project's
        ''' configuration file and backs up its database when the project asks for it. It then runs
        ''' the CHK for each installed product that has a matching available version, marking each
        ''' product 2 on success or 3 on failure. A project without backup permission is skipped
        ''' entirely.
        ''' </summary>
        Public Sub UpdateSatellite(ProjectInfo As CLS_ProjectInfo)
            Try
                ' BackupPermission is filled by CLS_Processes.BackupPermission during
                ' verification; a project that was never verified keeps the default False and is
                ' skipped.
                If Not ProjectInfo.BackupPermission Then Exit Sub

                Dim _BalProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project()
                Dim _Project As PROCNASA.BusinessLayer.CLS_Config99 = _BalProject.GetConnectionStringsObject(ProjectInfo)

                ' Loads the schema and saves the configuration under the name config99i.ini before
                ' the backup and CHK steps that follow.
                _Project.LoadXMLSchema()
                _Project.ConfigFileName = "config99i.ini"
                _Project.Save()

                ' Only the project and callback are set. Initialize below therefore builds
                ' PathFiles from Nothing names; it is rebuilt per product further down once
                ' SatelliteName and the versions are known.
                Dim _Processes As New CLS_Processes With {.CallBack = Me.CallBack, .ProyectInfo = ProjectInfo} ' Se incluye el id del proyecto

                _Processes.Initialize()

                '1: Respaldando la base de datos.
                If Not _Processes.BackupDB(ProjectInfo.DoBackup) Then Exit Sub

                ' Llena la info de instalacion si existe
                Dim ProductsInfo As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(ProjectInfo)
                ' ProductsListInfo holds the installed versions; ProductsInfo holds the available
                ' ones, matched by name ignoring case. A product with no match is skipped, so its
                ' UpdateCompleted keeps whatever value it had.
                For Each _Product As CLS_ProductInfo In ProjectInfo.ProductsListInfo
                    Try
                        ' Find returns Nothing when no available product has this name, which the
                        ' next line skips; an exception here is caught for this product only.
                        Dim MatchProduct As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo = ProductsInfo.Find(Function(e) e.Name.Equals(_Product.Name, StringComparison.OrdinalIgnoreCase))
                        If IsNothing(MatchProduct) Then Continue For

                        With _Processes
                            .SatelliteName = _Product.Name
                            .OldVersion = _Product.Version

                            .NewVersion = MatchProduct.Version
                            ' Reuses the record from an earlier download or install of the same
                            ' product and version, compared case-sensitively. When none matches,
                            ' Find yields Nothing and ExecuteCHK fetches the record itself.
                            If Not Installations Is Nothing Then _Processes.InstalacionInfo = Installations.Find(Function(e) e.Producto.Equals(_Processes.SatelliteName) AndAlso e.Version.Equals(_Processes.NewVersion))

                            ' Must run after the name and versions change so PathFiles points at
                            ' this product's folders for the CHK and any rollback.
                            .Initialize()
                            ' 2 marks success and 3 failure, the codes
                            ' CLS_ProjectInfo.UpdateCompleted aggregates. ProcessToPerform is left
                            ' False on this instance, so a failing CHK runs the update rollback.
                            _Product.UpdateCompleted = If(.ExecuteCHK, 2, 3)
                        End With

                    Catch ex As Exception
                        ' A failing product is only logged; the loop continues with the next
                        ' product.
                        Console.WriteLine(String.Format("{0}. Código: {1}", _Product.Name, ex.Message))
                    End Try
                Next

            Catch ex As Exception
                Console.WriteLine(String.Format("Error al Actualizar Satélites. Código: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Updates each project in turn; per-project failures are caught inside UpdateSatellite, so
        ''' one project does not stop the others.
        ''' </summary>
        Public Sub UpdateSatellites(ProjectsProductsList As List(Of CLS_ProjectInfo))
            Try
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.BeginVerification, Nothing)

                For Each _Project As CLS_ProjectInfo In ProjectsProductsList
                    UpdateSatellite(_Project)
                Next

                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.EndProductUpdate, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.ErrorVerification, ex.Message)
            Finally
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.FinalizeVerification, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the list of products that have an available version, across all projects. Each
        ''' installed product whose name matches an available product (ignoring case) gets
        ''' NewVersion set from it. A product enters the result once per name and target version, so
        ''' two projects on the same product and version yield one entry. Any failure is rethrown
        ''' with a message prefix.
        ''' </summary>
        Public Shared Function GetAllSatellitesUpdates(ProjectsList As List(Of CLS_ProjectInfo)) As List(Of CLS_ProductInfo)
            Try
                Dim _ListResult As List(Of CLS_ProductInfo) = New List(Of CLS_ProductInfo)
                For Each _Project As CLS_ProjectInfo In ProjectsList
                    Dim _LocalProducts As List(Of CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo) = CLS_ProductsProcess.GetProducts(_Project)

                    ' To avoid Nothing
                    If _Project.ProductsListInfo Is Nothing Then Continue For

                    For Each _Item As CLS_ProductInfo In _Project.ProductsListInfo
                        Dim availableProduct As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo = _LocalProducts.Find(Function(e) e.Name.Equals(_Item.Name, StringComparison.OrdinalIgnoreCase))
                        If Not IsNothing(availableProduct) Then
                            ' Written on every matching item, including duplicates that are not
                            ' added, so each project's own list also carries the target version.
                            _Item.NewVersion = availableProduct.Version
                            ' Every item already in _ListResult had NewVersion assigned before it
                            ' was added, so e.NewVersion is populated when compared here.
                            Dim ExistInList As CLS_ProductInfo = _ListResult.Find(Function(e) e.Name.Equals(availableProduct.Name, StringComparison.OrdinalIgnoreCase) AndAlso e.NewVersion.Equals(availableProduct.Version, StringComparison.OrdinalIgnoreCase))
                            ' The first project's item is the one kept; later duplicates stay only
                            ' in their own project's list.
                            If IsNothing(ExistInList) = True Then _ListResult.Add(_Item)
                        End If
                    Next
                Next
                Return _ListResult
            Catch ex As Exception
                Throw New Exception(String.Format("Error al traer las actualizaciones de productos. Código: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Wraps a step name and optional text into a response object and fires it on the given
        ''' callback.
        ''' </summary>
        Public Shared Sub PostCallbackString(Callback As CLS_BackgroundCallBack, StepCustom As String, str As String)
            Callback.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = StepCustom, .StrValue = str})
        End Sub

        ''' <summary>
        ''' Install-side verification. It runs the same connection, permission, space and backup
        ''' checks as VerifyRequirement, plus a dependency check for SatelliteName and
        ''' SatelliteVersion, and tests every result. VerifyComplete is set only when all five pass;
        ''' backupSize is copied out once the space check succeeds.
        ''' </summary>
        Public Sub VerifyRequirementInstall(Optional ListProjectInfo As List(Of CLS_ProjectInfo) = Nothing)
            Try

                Dim _Processes As New CLS_Processes With {.CallBack = Me.CallBack, .doBackup = Me.doBackup}

                ' Check Connection
                Dim valid As Boolean = _Processes.CheckConnection
                If Not valid Then Exit Sub

                ' Check folder access permission
                valid = _Processes.DiskPermission
                If Not valid Then Exit Sub

                ' Check disk space available
                valid = If(ListProjectInfo Is Nothing, _Processes.DiskSpace(Nothing), _Processes.DiskSpace(ListProjectInfo))
                If Not valid Then Exit Sub
                ' DiskSpace accumulated this on the CLS_Processes instance, which is discarded
                ' when the method ends, so the value is copied onto this class.
                backupSize = _Processes.backupSize

                ' Permiso para actualizar los Proyectos
                valid = _Processes.BackupPermission(ListProjectInfo)
                ' Here a refusal stops the checks, unlike VerifyRequirement, which does not test
                ' this result.
                If Not valid Then Exit Sub

                ' Validando dependencias
                valid = _Processes.CheckRulesDependencia(Me.SatelliteName, Me.SatelliteVersion)
                If Not valid Then Exit Sub

                ' valid is True at this point, since every failing check exited earlier.
                Me.VerifyComplete = valid
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Entry point for an install check. Passing Nothing makes the space and backup permission
        ''' checks run once instead of per project.
        ''' </summary>
        Public Sub VerifyRequirementstInstall()
            Try
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.BeginVerification, Nothing)

                VerifyRequirementInstall(Nothing)

                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.EndVerification, Nothing)

            Catch ex As Exception
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.ErrorVerification, ex.Message)
            Finally
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.FinalizeVerification, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Full update of one product for ProyectINFOInstall. Beyond the download pipeline, it
        ''' closes running copies and backs up files. It backs up the database when allowed, runs
        ''' the CHK unless only DLLs are wanted, and optionally removes the downloads. With
        ''' ProcessToPerform False, each CLS_Processes rollback undoes the steps before it. For
        ''' example, a CHK failure moves the new files back out, extracts the zipped backup and
        ''' returns the old files to the program folder.
        ''' </summary>
        Public Sub UpdateSatellite(ProductInfo As CLS_ProductInfo)
            Try
                ' La instalación se ejecuta de manera independiente a la actualización; en la instalación no se requiere respaldo de la base de datos
                Dim _Processes As New CLS_Processes With {.CallBack = Me.CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion, .ProyectInfo = ProyectINFOInstall, .ProcessToPerform = Me.isInstallProcess, .KeepDownloadedFile = True}

                ' 0_ Initialize
                _Processes.Initialize()

                ' 1: Buscar Satelite a Actualizar
                Dim valid As Boolean = _Processes.FindSatellite(True)
                If Not valid Then Exit Sub 'Error on Find Satellite

                ' Recorded right after FindSatellite, as in DownloadSatellite, so the
                ' project-based update can find it later.
                Installations.Add(_Processes.InstalacionInfo)

                ' 2: Descargar version
                valid = _Processes.DownloadVersion()
                If Not valid Then Exit Sub ' Error on Download satellite

                ' 3: Cerrar satelite
                valid = _Processes.KillProcess()
                If Not valid Then Exit Sub 'Error on Kill process

                ' 4: Respaldando versión actual
                valid = _Processes.BackCurrentVersion()
                If Not valid Then Exit Sub ' Error on Backup current version

                ' 5: Comprimir archivos respaldados
                valid = _Processes.CompressBackupFiles()
                If Not valid Then Exit Sub ' Error on Backup current version

                ' Fetched again rather than reusing InstalacionInfo; its rules decide below
                ' whether the database backup is taken.
                Dim installationInfo As Chk_Net.ProductsService.CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)
                Dim EnableBackupDB As Boolean = True

                ' A version whose rules include ACTUALIZAR_BASE_DE_DATOS skips the backup; a
                ' version with no rules at all keeps it enabled.
                If Not installationInfo.Reglas Is Nothing AndAlso installationInfo.Reglas.Any(Function(e) e.Accion = Chk_Net.ProductsService.CLS_ReglaInfo.enumCLS_ReglaInfoAccion.ACTUALIZAR_BASE_DE_DATOS) Then
                    EnableBackupDB = False
                End If

                ' OnlyUpdateDlls also skips the CHK below, so both database-related steps are left
                ' out together.
                If Me.OnlyUpdateDlls Then
                    EnableBackupDB = False
                End If

                ' Si el proyecto no requiere respaldo de Base de datos no se hace el backup
                If Not doBackup Then
                    EnableBackupDB = False
                End If

                ' 6: Respaldando base de datos
                valid = _Processes.BackupDB(EnableBackupDB)

                ' BackupDB returns True when told not to back up, so only a real backup failure
                ' stops the pipeline here.
                If Not valid Then Exit Sub ' Error On Backup DB

                ' 7: Descomprimir nueva version
                valid = _Processes.unZipFile()

                If Not valid Then Exit Sub ' Error on Unzip new version

                ' 8: Actualizar dlls versiones
                valid = _Processes.MoveFiles()

                If Not valid Then Exit Sub 'Error on Copy New Version to Program Folder

                ' 9: Ejecutar CHK (solo si no se actualizan únicamente las DLLs)
                If Not Me.OnlyUpdateDlls Then
                    ' ExecuteCHK itself returns True without launching anything when the version's
                    ' rules contain no EJECUTAR_CHK entry.
                    valid = _Processes.ExecuteCHK()

                    If Not valid Then Exit Sub ' Error on Check and Update
                End If

                ' Revisar si mantenemos el archivo original o el Zip para futuros usos
                If Not Me.KeepDownloadedFile Then
                    ' DeleteZip clears the download folder except the newest archive per product,
                    ' rewrites the local list of installed files and asks the server to clean up.
                    valid = _Processes.DeleteZip()
                    If Not valid Then Exit Sub ' Error on Delete zip file
                End If

                ' valid is True here, since every failing step above exits before this line.
                Me.installComplete = valid
            Catch ex As Exception
                Console.WriteLine(String.Format("ERROR WARNING. No se ha encontrado o no se pudo descargar el Chk_Net. No puede continuar. Motivo: {0}", ex.Message))
            End Try
        End Sub

        ' Habilita el update, install, delete en un solo proceso
        Public Sub NewInstallSatellite(ProductInfo As CLS_ProductInfo)
            ' Installs a satellite that is not yet present: find, download, unpack and move the
            ' files, then back up the database if allowed, run the CHK and optionally clean up.
            ' Unlike UpdateSatellite, no running process is closed and no current files are backed
            ' up or zipped. When isInstallProcess is True, a failure in unzip, move or CHK runs
            ' the install rollback.
            Try
                Dim _Processes As New CLS_Processes With {.CallBack = Me.CallBack, .SatelliteName = ProductInfo.Name, .OldVersion = ProductInfo.Version, .NewVersion = ProductInfo.NewVersion, .ProyectInfo = Me.ProyectINFOInstall, .ProcessToPerform = Me.isInstallProcess, .KeepDownloadedFile = True}

                ' 0_ Initialize
                _Processes.Initialize()

                ' 1: Buscar Satelite a Actualizar
                Dim valid As Boolean = _Processes.FindSatellite(True)
                If Not valid Then Exit Sub 'Error on Find Satellite

                Installations.Add(_Processes.InstalacionInfo)

                ' 2: Descargar version
                valid = _Processes.DownloadVersion
                If Not valid Then Exit Sub ' Error on Download satellite

                ' 7: Descomprimir nueva version
                valid = _Processes.unZipFile
                If Not valid Then Exit Sub ' Error on Unzip new version

                ' 8: Mover archivos
                valid = _Processes.MoveFiles
                If Not valid Then Exit Sub 'Error on Copy New Version to Program Folder

                ' The database backup decision is made after the files are in place, the reverse
                ' of UpdateSatellite, using the same three conditions.
                Dim installationInfo As Chk_Net.ProductsService.CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(ProductInfo.Name, ProductInfo.NewVersion)

                Dim EnableBackupDB As Boolean = True

                If Not installationInfo.Reglas Is Nothing AndAlso installationInfo.Reglas.Any(Function(e) e.Accion = Chk_Net.ProductsService.CLS_ReglaInfo.enumCLS_ReglaInfoAccion.ACTUALIZAR_BASE_DE_DATOS) Then
                    EnableBackupDB = False
                End If

                If Me.OnlyUpdateDlls Then
                    EnableBackupDB = False
                End If

                ' Si el proyecto no requiere respaldo de Base de datos no se hace el backup
                If Not doBackup Then
                    EnableBackupDB = False
                End If

                ' 3: Respaldando Base de datos
                valid = _Processes.BackupDB(EnableBackupDB)

                If Not valid Then Exit Sub ' Error On Backup DB

                ' 9: Ejecutar CHK (solo si no se actualizan únicamente las DLLs)
                If Not Me.OnlyUpdateDlls Then
                    valid = _Processes.ExecuteCHK
                    If Not valid Then Exit Sub ' Error on Check and Update
                End If

                ' Revisar si mantenemos el archivo original o el Zip para futuros usos
                If Not Me.KeepDownloadedFile Then
                    valid = _Processes.DeleteZip
                    If Not valid Then Exit Sub ' Error on Delete zip file
                End If

                Me.installComplete = valid
            Catch ex As Exception
                Console.WriteLine(String.Format("ERROR WARNING. No se ha encontrado o no se pudo descargar el Chk_Net. No puede continuar. Motivo: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Chooses the install or the update pipeline by isInstallProcess and frames it with
        ''' BeginVerification, EndProductUpdate and FinalizeVerification events.
        ''' </summary>
        Public Sub NewInstallSatellites(ProductInfo As CLS_ProductInfo)
            Try
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.BeginVerification, Nothing)

                If Me.isInstallProcess = True Then
                    NewInstallSatellite(ProductInfo)
                Else
                    UpdateSatellite(ProductInfo)
                End If

                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.EndProductUpdate, Nothing)
            Catch ex As Exception
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.ErrorVerification, ex.Message)
            Finally
                PostCallbackString(CallBack, BackgroundTask.CLS_BackgroundCallBack.CallBackGeneralStep.FinalizeVerification, Nothing)
            End Try
        End Sub

#Region "Process"

        ''' <summary>
        ''' Carries out the individual steps for one satellite. Each public step reports progress
        ''' and then Completed or Error through CallBack, and logs to the update log. On failure a
        ''' step starts the matching rollback and returns False, so callers only test the Boolean.
        ''' Initialize must be called before any step that touches files, since PathFiles is created
        ''' there from SatelliteName and the two versions.
        ''' </summary>
        Public Class CLS_Processes

#Region "Variables"
            ' Variables Iniciales
            Private SessionEndOK As New List(Of String)
            ''' <summary>
            ''' Current download attempt, starting at 1 and raised by WClient_DownloadCompleted
            ''' before each retry. With its limit of 5, the download is tried at most six times per
            ''' instance.
            ''' </summary>
            Private CountDownloadAttempt As Integer = 1
            Private SessionEndCancelled As New List(Of String)
            Private boolDownloadCanceled As Boolean = False
            Private boolProcessCancelled As Boolean = False
            ''' <summary>
            ''' Blocks DownloadVersion until the WebClient raises DownloadFileCompleted, turning the
            ''' asynchronous download into a waiting call.
            ''' </summary>
            Private downloadCompleted As New ManualResetEventSlim(False)
            ''' <summary>
            ''' Built by Initialize. Every path used by the file steps comes from here, so it must
            ''' be rebuilt whenever SatelliteName or the versions change.
            ''' </summary>
            Private PathFiles As CLS_PathFiles
            Private Wclient As WebClient
            ''' <summary>
            ''' Running AND of the verification checks: CheckConnection assigns it, and each later
            ''' check keeps it True only if that check also passed.
            ''' </summary>
            Private blnSuccess As Boolean = False
#End Region

            Public Property SatelliteName As String
            Public Property OldVersion As String
            Public Property NewVersion As String
            ''' <summary>
            ''' Project whose databases BackupDB and ExecuteCHK use; SetProgressStatus also stamps
            ''' its Id on every step.
            ''' </summary>
            Public Property ProyectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            ''' <summary>
            ''' Record for SatelliteName at NewVersion, holding URLDescarga, Boletin, Reglas and
            ''' Archivos. It is set by FindSatellite or CheckRulesDependencia, or assigned by the
            ''' caller before ExecuteCHK.
            ''' </summary>
            Public Property InstalacionInfo As Chk_Net.ProductsService.CLS_InstalacionInfo
            Public Property Automatic As Boolean
            Public Property CallBack As CLS_BackgroundCallBack
            ''' <summary>
            ''' Only decides whether CleanUnzipSatellite deletes the downloaded archive during
            ''' rollback.
            ''' </summary>
            Public Property KeepDownloadedFile As Boolean
            ' True = Instalar; False = Actualizar
            Public Property ProcessToPerform As Boolean

            ' Espacio requerido para el respaldo
            Public Property backupSize As Double

            ' Determina si se hace o no backup
            Public Property doBackup As Boolean

            ''' <summary>
            ''' Starts only the connection check; the other checks are run separately by the
            ''' callers.
            ''' </summary>
            Public Sub StartVerify()
                CheckConnection()
            End Sub

            ''' <summary>
            ''' Reports Waiting, asks CLS_ProductsProcess whether the internet is reachable, then
            ''' reports Completed or Error. An exception becomes an Error step and a False result.
            ''' </summary>
            Public Function CheckConnection() As Boolean
                Dim requirementStep As New StatusVerifyStep
                Try
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.Connection
                    requirementStep.Status = CLS_Process.StatusStepType._Waiting
                    requirementStep.Message = "Revisando conexión..."
                    SetRequirementStatus(requirementStep)

                    Dim ConnectionResult As Boolean
                    Dim MsgError As String = String.Empty

                    ConnectionResult = CLS_ProductsProcess.IsConectedToInternet()
                    MsgError = IIf(ConnectionResult, "OK", "No hay conexión a Internet")

                    ' Assigned outright because the connection is the first check in the
                    ' verification order; the later checks only narrow it.
                    blnSuccess = ConnectionResult

                    With requirementStep
                        requirementStep.Status = If(ConnectionResult, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = MsgError
                    End With
                    SetRequirementStatus(requirementStep)

                    Return ConnectionResult

                Catch ex As Exception
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.Connection
                    requirementStep.Message = String.Format("Error al actualizar el servicio. Código: {0}.", ex.Message)
                    requirementStep.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(requirementStep)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Treats the program folder as usable when its access control list can be read; any
            ''' exception from that call counts as missing permission.
            ''' </summary>
            Public Function DiskPermission() As Boolean
                Dim requirementStep As New StatusVerifyStep
                Try
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.PermissionFolder
                    requirementStep.Status = CLS_Process.StatusStepType._Waiting
                    requirementStep.Message = "Revisando permisos carpeta del producto..."
                    SetRequirementStatus(requirementStep)

                    Dim valid As Boolean = False

                    Try
                        ' Application.StartupPath is the folder the running program started from,
                        ' the same folder PathFiles.MainPath resolves.
                        Directory.GetAccessControl(Application.StartupPath)
                        valid = True
                    Catch
                        valid = False
                    End Try

                    Dim message As String = IIf(valid, "OK", "Error en permisos de lectura escritura en la ruta del producto")
                    ' Keeps blnSuccess False once an earlier check failed; otherwise it takes this
                    ' check's result.
                    blnSuccess = IIf(blnSuccess, valid, blnSuccess)
                    With requirementStep
                        requirementStep.Status = If(valid, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = message
                    End With
                    SetRequirementStatus(requirementStep)
                    Return valid
                Catch ex As Exception
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.PermissionFolder
                    requirementStep.Message = String.Format("Error al actualizar el servicio. Código: {0}.", ex.Message)
                    requirementStep.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(requirementStep)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Checks free space on the program's drive. With doBackup False it passes at once.
            ''' Otherwise it sums the database backup size of each project that wants a backup, or
            ''' takes one size when no list is given, and requires more than 1 GB free. It also
            ''' fails when free space is below the backup size, but only for a local database.
            ''' </summary>
            Public Function DiskSpace(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
                Dim requirementStep As New StatusVerifyStep
                Try
                    ' 4_ Revisando espacio disponible actualización
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.AvaliableSpace
                    requirementStep.Status = CLS_Process.StatusStepType._Waiting
                    requirementStep.Message = "Revisando espacio disponible..."
                    SetRequirementStatus(requirementStep)

                    ' Si no se requiere respaldo de Base de datos no se revisa el espacio
                    If Not doBackup Then
                        requirementStep.Status = CLS_Process.StatusStepType._Completed
                        requirementStep.Message = "No requiere revisión de espacio disponible en disco."
                        SetRequirementStatus(requirementStep)
                        Return True
                    End If

                    Dim _ProjectInfo As CLS_ProjectInfo
                    ' An empty list falls back to the single-size branch, the same as Nothing.
                    If Not ProjectList Is Nothing AndAlso ProjectList.Count > 0 Then
                        Dim BalProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        For Each _ProjectInfo In ProjectList
                            ' CheckSizeBackupDB takes no argument, so each project is made current
                            ' by setting the global CONFIG before the call; that global keeps the
                            ' last project afterwards.
                            PROCNASA.[GLOBAL].CONFIG = BalProject.GetConnectionStringsObject(_ProjectInfo)
                            If _ProjectInfo.DoBackup Then
                                ' Accumulated with += on the instance, which starts at 0 for each
                                ' new CLS_Processes.
                                backupSize += CLS_ProductsProcess.CheckSizeBackupDB()
                            End If
                        Next
                    Else
                        backupSize = CLS_ProductsProcess.CheckSizeBackupDB()
                    End If

                    ' Takes the drive letter, e.g. "C" from a startup path on drive C, which
                    ' DriveInfo accepts.
                    Dim PathStartup As String = Application.StartupPath.Substring(0, 1)
                    Dim DiskInfo As New DriveInfo(PathStartup)
                    Dim valid As Boolean = False
                    Dim ValidMessage As String = String.Empty

                    ' A drive that is not ready leaves valid False.
                    If DiskInfo.IsReady Then
                        ' Converts free bytes to whole GB with rounding: 1.4 GB becomes 1 and
                        ' fails the next test, while 1.6 GB becomes 2 and passes.
                        Dim size As Long = CLng(DiskInfo.AvailableFreeSpace / 1073741824)
                        If size > 1 Then
                            valid = True
                        Else
                            ValidMessage = "Es importante tener almenos 1 GB de espacio disponible."
                        End If
                        ' Solo se bloquea por falta de espacio cuando la base de datos es local
                        If size < backupSize Then
                            ' A local database makes the step fail. A remote database only gets a
                            ' recommendation message and keeps the earlier result. For example, 10
                            ' GB free with a backupSize of 12 fails only when the database is
                            ' local.
                            If CLS_ProductsProcess.IsLocalDB() Then
                                valid = False
                                ValidMessage = String.Format("El espacio disponible debe ser al menos el espacio necesario parala Actualización y el respaldo de bases de datos locales ({0} GB).", backupSize)
                            Else
                                ValidMessage = String.Format("Se recomienda tener al menos {0} GB disponibles para evitar errores en la Actualización o el Respaldo.", backupSize)
                            End If
                        End If
                    End If
                    blnSuccess = IIf(blnSuccess, valid, blnSuccess)
                    With requirementStep
                        requirementStep.Status = If(valid, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = If(String.IsNullOrEmpty(ValidMessage), "OK", ValidMessage)
                    End With
                    SetRequirementStatus(requirementStep)

                    Return valid

                Catch ex As Exception
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.AvaliableSpace
                    requirementStep.Message = String.Format("Error al actualizar el servicio. Código: {0}.", ex.Message)
                    requirementStep.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(requirementStep)
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Asks whether database backups may be made, once or per project, and records the
            ''' answer on each project's BackupPermission. A project that wants no backup is granted
            ''' without asking. The loop stops at the first refusal, leaving later projects with
            ''' their previous value; the last value checked becomes the result.
            ''' </summary>
            Public Function BackupPermission(Optional ProjectList As List(Of CLS_ProjectInfo) = Nothing) As Boolean
                Dim valid As Boolean = False
                Dim requirementStep As New StatusVerifyStep
                Try
                    ' 5_ Revisando permiso para backup de DB
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.BackupPermission
                    requirementStep.Status = CLS_Process.StatusStepType._Waiting
                    requirementStep.Message = "Permiso para realizar backup..."
                    SetRequirementStatus(requirementStep)

                    Dim MsgError As String = String.Empty
                    ' Validando permiso por cada proyecto
                    Dim BalProject As CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                    Dim _ProjectInfo As CLS_ProjectInfo
                    If Not ProjectList Is Nothing AndAlso ProjectList.Count > 0 Then
                        BalProject = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        For Each _ProjectInfo In ProjectList
                            ' Same global CONFIG switch as in DiskSpace, so HasBackupPermission is
                            ' evaluated against this project.
                            PROCNASA.[GLOBAL].CONFIG = BalProject.GetConnectionStringsObject(_ProjectInfo)

                            ' Verifica si el proyecto requiere respaldo de datos antes de pedir permisos
                            If Not _ProjectInfo.DoBackup Then
                                valid = True
                            Else
                                valid = CLS_ProductsProcess.HasBackupPermission()
                            End If

                            _ProjectInfo.BackupPermission = valid
                            ' A refusal ends the loop; projects after this one are not evaluated.
                            If Not _ProjectInfo.BackupPermission Then Exit For
                        Next
                    Else
                        valid = CLS_ProductsProcess.HasBackupPermission()
                    End If

                    MsgError = IIf(valid, "OK", "No tiene permisos para crear y restaurar backups de la Base de Datos")
                    blnSuccess = IIf(blnSuccess, valid, blnSuccess)

                    With requirementStep
                        requirementStep.Status = If(valid, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = MsgError
                    End With

                    SetRequirementStatus(requirementStep)
                    Return valid

                Catch ex As Exception
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.BackupPermission
                    requirementStep.Message = String.Format("Error al actualizar el servicio. Código: {0}.", ex.Message)
                    requirementStep.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(requirementStep)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Resolves the installation record for the satellite and version. When its rules
            ''' include INSTALAR_PRODUCTO, it checks that each product named in such a rule's
            ''' Parametros is a registered satellite, matching ProgramCode ignoring case and the
            ''' parameter's surrounding spaces. When several are missing, the message and
            ''' ProductName refer to the last one. Nothing for either argument leaves blnResult
            ''' False and the message empty.
            ''' </summary>
            Public Function CheckRulesDependencia(SatelliteName As String, NewVersion As String) As Boolean
                Dim requirementStep As New StatusVerifyStep
                Dim blnResult As Boolean
                Try
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.Dependence
                    requirementStep.Status = CLS_Process.StatusStepType._Waiting
                    requirementStep.Message = "Verificando dependencias..."
                    SetRequirementStatus(requirementStep)

                    Dim MsgError As String = String.Empty
                    Dim MsgOk As String = String.Empty
                    Dim ProductName As String = String.Empty

                    If Not SatelliteName Is Nothing AndAlso Not NewVersion Is Nothing Then
                        ' Stored on the instance's InstalacionInfo as a side effect of the check.
                        InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)
                        blnResult = True
                        MsgOk = "Producto instalado"

                        If Not InstalacionInfo Is Nothing AndAlso Not InstalacionInfo.Reglas Is Nothing AndAlso InstalacionInfo.Reglas.Any(Function(e) e.Accion = Chk_Net.ProductsService.CLS_ReglaInfo.enumCLS_ReglaInfoAccion.INSTALAR_PRODUCTO) Then
                            ' Revisa que los productos de los que depende estén instalados
                            Dim _BalSatellite As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                            Dim ListSatellites As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo) = _BalSatellite.GetSatellites()

                            For intRegla As Integer = 0 To InstalacionInfo.Reglas.Length - 1
                                If InstalacionInfo.Reglas(intRegla).Accion = Chk_Net.ProductsService.CLS_ReglaInfo.enumCLS_ReglaInfoAccion.INSTALAR_PRODUCTO AndAlso Not String.IsNullOrEmpty(InstalacionInfo.Reglas(intRegla).Parametros) Then
                                    If ListSatellites.Find(Function(e) e.ProgramCode.ToUpper() = InstalacionInfo.Reglas(intRegla).Parametros.ToUpper().Trim()) Is Nothing Then
                                        blnResult = False
                                        MsgOk = String.Format("El producto {0} requiere que {1} esté instalado; revise {2}.", SatelliteName, InstalacionInfo.Reglas(intRegla).Parametros.Trim(), "la Base de Datos")
                                        ProductName = InstalacionInfo.Reglas(intRegla).Parametros.Trim()
                                    End If
                                End If
                            Next
                        End If
                    End If
                    ' Both branches yield MsgOk, which holds either the success text or the last
                    ' missing-dependency message.
                    MsgError = IIf(blnResult, MsgOk, MsgOk)
                    blnSuccess = IIf(blnSuccess, blnResult, blnSuccess)
                    With requirementStep
                        requirementStep.Status = If(blnResult, CLS_Process.StatusStepType._Completed, CLS_Process.StatusStepType._Error)
                        .Message = MsgError
                        ' Carries the name of the missing dependency to the listener; it stays
                        ' empty when nothing is missing.
                        .ProductName = ProductName
                    End With

                    SetRequirementStatus(requirementStep)
                    Return blnResult

                Catch ex As Exception
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.Dependence
                    requirementStep.Message = String.Format("Error al actualizar el servicio. Código: {0}.", ex.Message)
                    requirementStep.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(requirementStep)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Offers to install a dependency. It looks the product up by name among the project's
            ''' available products and shows the acceptance form modally. On acceptance it registers
            ''' the satellite and reloads the download control's data. Either way, the calling form
            ''' is then closed and reopened modally on a new thread through a fresh callback.
            ''' </summary>
            Public Function InstallDependency(ProyectInfo As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo, NameProduct As String, NameForm As Object, processToPerform As Boolean) As Boolean
                Dim product As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo
                Dim requirementStep As New StatusVerifyStep
                Try
                    If Not ProyectInfo Is Nothing AndAlso Not NameProduct Is Nothing Then
                        ' Exact, case-sensitive name match, unlike the case-insensitive matches
                        ' used elsewhere in this class.
                        product = New CLS_ProductsProcess().GetProducts(ProyectInfo).Find(Function(e) e.Name = NameProduct)

                        Dim resulAcepted As Boolean = False
                        If product IsNot Nothing Then

                            Dim frm As New Forms.xCNC270010 With {.SatelliteName = product.Name, .SatelliteVersion = product.Version, .ProyectInfo = ProyectInfo}

                            Using frm
                                ' Abriendo ventana modal de políticas
                                With frm
                                    .NameForm = frm
                                    .EnableForm = True
                                    .ShowDialog()
                                    resulAcepted = .Result
                                End With
                            End Using

                            If resulAcepted = True Then
                                ' Se registra la entrada del satelite en la lista de Satelites disponibles
                                Dim _BalSatellite As New CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL
                                _BalSatellite.RegisterSatellite(product.Name, product.Version)

                                Dim downloadSatellites As New Controls.DownloadSatellitesXtraUserControl
                                downloadSatellites.LoadData()
                            End If
                            ' Se cierra la ventana de instalación dependiente
                            NameForm.Close()
                            ' CallBack is replaced, so events from later steps on this instance go
                            ' to the new callback rather than the one the caller set.
                            CallBack = New CLS_BackgroundCallBack()
                            CallBack.RunMethod(New Thread(New ThreadStart(Sub() NameForm.ShowDialog())))
                        End If
                    End If

                Catch ex As Exception
                    requirementStep.CurrentStep = CLS_Process.VerifySteps.Dependence
                    requirementStep.Message = String.Format("Error al Instalar las dependencias. Código: {0}.", ex.Message)
                    requirementStep.Status = CLS_Process.StatusStepType._Error
                    SetRequirementStatus(requirementStep)
                End Try

            End Function

            ''' <summary>
            ''' Confirms the connection, looks up the download record for SatelliteName at
            ''' NewVersion, and fails when there is no record or no download URL. Progress goes 0,
            ''' 40, 80 and 100. When the record has a bulletin, an InstallAlert event carries the
            ''' satellite name and text, with BoolValue telling whether a bulletin link exists.
            ''' </summary>
            Public Function FindSatellite(CompleteInstall As Boolean) As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.SearchSatellite, .Status = CLS_Process.StatusStepType._Waiting, .ProgressAmount = 0, .Message = "Buscando satélite en repositorio..."}

                Try
                    ' 3_ Buscando Satélite en Repositorio
                    SetProgressStatus(_StatusStep, "Buscando Versión en Servidor")

                    ' Validando conexión
                    Dim IskConnected As Boolean = CLS_ProductsProcess.IsConectedToInternet()

                    If Not IskConnected Then Throw New Exception("No hay conexión a Internet")

                    _StatusStep.ProgressAmount = 40
                    SetProgressStatus(_StatusStep)

                    InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)

                    _StatusStep.ProgressAmount = 80
                    SetProgressStatus(_StatusStep)

                    If InstalacionInfo Is Nothing OrElse String.IsNullOrEmpty(InstalacionInfo.URLDescarga) Then
                        Throw New Exception("Satélite no encontrado")
                    End If

                    ' Envia el mensaje de Boletin para uso del menu
                    If Not String.IsNullOrEmpty(InstalacionInfo.Boletin) Then
                        Me.CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = CLS_BackgroundCallBack.CallBackStep.InstallAlert, .StrValue = SatelliteName, .MssgGral = String.Format("Version {0} Disponible - Boletín: {1}", NewVersion, InstalacionInfo.Boletin), .BoolValue = Not String.IsNullOrEmpty(InstalacionInfo.URLBoletin)})
                    End If

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Versión de Satélite encontrada"
                    SetProgressStatus(_StatusStep, "Versión de Satélite encontrada")

                    ' With CompleteInstall False the function reaches its end without a Return and
                    ' yields False even after finding the version; every caller in this class
                    ' passes True.
                    If CompleteInstall Then Return True
                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    ' Doesn't throw exeption to start next step: False
                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Ensures the download folder exists, then reuses a non-empty file already at
            ''' DownloadFullFileName or downloads it. It then checks that the file opens as a zip.
            ''' An invalid zip or any exception goes to WClient_DownloadCompleted, which deletes the
            ''' file and calls this method again. The attempts therefore form a recursion bounded by
            ''' CountDownloadAttempt.
            ''' </summary>
            Public Function DownloadVersion() As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}

                Try
                    ' 4_ Descarga
                    _StatusStep.Message = If(Me.CountDownloadAttempt = 1, "Descargando Satélite", String.Format("Descargando Satélite - Intento {0}", Me.CountDownloadAttempt))
                    SetProgressStatus(_StatusStep, "Descargando Satelite")

                    ' Si el directorio de descarga no existe se crea:
                    If Not Directory.Exists(PathFiles.DownloadFullFolderName) Then Directory.CreateDirectory(PathFiles.DownloadFullFolderName)

                    Dim validZip As Boolean = False
                    ' Si el archivo de descarga existe se revisa; en caso contrario se procede a descargar nuevamente
                    If File.Exists(PathFiles.DownloadFullFileName) AndAlso New FileInfo(PathFiles.DownloadFullFileName).Length > 0 Then
                        ' A file left by an earlier run is reused without downloading; if it is
                        ' corrupt, the zip check below sends it to the retry, which deletes it
                        ' first.
                        validZip = True
                    Else

                        ' Removes a zero-length leftover so the download starts with no file at
                        ' the target.
                        If File.Exists(PathFiles.DownloadFullFileName) Then File.Delete(PathFiles.DownloadFullFileName)

                        Dim _WebClient As New WebClient()
                        ' The handlers report percentage progress and release the wait when the
                        ' transfer ends, whether it succeeded or not.
                        AddHandler _WebClient.DownloadProgressChanged, AddressOf WClient_DownloadProgressChanged
                        AddHandler _WebClient.DownloadFileCompleted, AddressOf WClient_DownloadFileCompleted

                        _WebClient.Credentials = New NetworkCredential("<user>", "<password>")

                        ' Reset before starting, so a signal from an earlier attempt cannot
                        ' release this wait early.
                        downloadCompleted.Reset()
                        _WebClient.DownloadFileAsync(New Uri(InstalacionInfo.URLDescarga), PathFiles.DownloadFullFileName)
                        ' Blocks this thread until DownloadFileCompleted sets the event; a failed
                        ' transfer sets it too and is then caught by the zip check.
                        downloadCompleted.Wait()

                    End If

                    ' Revisar descompresión
                    Try
                        ' Opening and immediately disposing the archive is the integrity test;
                        ' ZipFile.Read throws for a file that is not a readable zip.
                        Using _Zip As ZipFile = ZipFile.Read(PathFiles.DownloadFullFileName)
                        End Using

                        validZip = True
                    Catch
                        validZip = False
                    End Try

                    If validZip Then
                        _StatusStep.Status = CLS_Process.StatusStepType._Completed
                        _StatusStep.ProgressAmount = 100
                        _StatusStep.Message = "Proceso de descarga realizado exitosamente"
                        SetProgressStatus(_StatusStep, _StatusStep.Message)
                        Return True
                    Else
                        Return WClient_DownloadCompleted()
                    End If

                Catch
                    Return WClient_DownloadCompleted()
                End Try

            End Function

            ''' <summary>
            ''' Retry handler. While CountDownloadAttempt is at most 5, it waits 3 seconds, deletes
            ''' the partial file and downloads again. Attempts are numbered 1 to 6; after the sixth
            ''' fails it reports an error step and returns the default False, because no Return is
            ''' reached.
            ''' </summary>
            Private Function WClient_DownloadCompleted() As Boolean
                Try
                    If Me.CountDownloadAttempt <= 5 Then

                        Me.CountDownloadAttempt += 1
                        Thread.Sleep(3000)

                        If File.Exists(PathFiles.DownloadFullFileName) Then File.Delete(PathFiles.DownloadFullFileName)
                        ' The recursive result flows back through every earlier call, so a later
                        ' successful attempt makes the first DownloadVersion return True.
                        Return DownloadVersion()

                    End If

                    Me.boolDownloadCanceled = False
                    Dim _StatusStepError As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Error, .ProgressAmount = 0, .Message = "No se ha encontrado o no se pudo descargar el componente. No puede continuar."}
                    SetProgressStatus(_StatusStepError, String.Format("Error en Instalación Automática {0}", SatelliteName))

                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Function

            ''' <summary>
            ''' Raised by WebClient during the transfer; forwards the percentage as a Processing
            ''' step without writing to the log.
            ''' </summary>
            Private Sub WClient_DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
                Try
                    Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = e.ProgressPercentage, .Message = Nothing}
                    SetProgressStatus(_StatusStep)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try

            End Sub

            ''' <summary>
            ''' Releases the wait in DownloadVersion; errors and cancellation also arrive here and
            ''' are judged afterwards by the zip check.
            ''' </summary>
            Private Sub WClient_DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
                downloadCompleted.Set() ' Se libera
            End Sub

            ''' <summary>
            ''' Closes running copies of the satellite from the program folder once the user agrees.
            ''' A refusal throws, which reports the error and runs the update rollback from
            ''' KillProcess; that rollback only marks the download and search steps as undone.
            ''' </summary>
            Public Function KillProcess() As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.KillProcess, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}

                Try
                    ' 5_ Cerrando Proceso
                    SetProgressStatus(_StatusStep, "Cerrando Servicio")

                    If boolProcessCancelled Then Throw New Exception("Errores en proceso Backup")

                    Dim _listProcess As List(Of Process) = KillingProcess()

                    If Not _listProcess Is Nothing AndAlso _listProcess.Count > 0 Then
                        ' OK kills every matched process; Cancel aborts the step with an error.
                        If MessageBox.Show(String.Format("El producto {0} esta siendo ejecutado por otro usuario.{1}¿Desea cerrarlo?", SatelliteName, Environment.NewLine), "Cerrando producto", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then

                            For Each _Process As Process In _listProcess
                                _Process.Kill()
                                ' Waits for each process to exit, so its files are no longer held
                                ' by it when the next steps back them up and replace them.
                                _Process.WaitForExit()
                            Next

                        Else
                            Throw New Exception("La actualización del producto no puede ejecutarse ya que está siendo utilizado")
                        End If
                    End If

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Proceso realizado con éxito"
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    UpdateByRollbac(CLS_Process.StepTypeUpdate.KillProcess)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Lists processes named SatelliteName on this machine whose executable is exactly
            ''' MainPath\SatelliteName.exe, ignoring case, so a program with the same name elsewhere
            ''' is left alone.
            ''' </summary>
            Private Function KillingProcess() As List(Of Process)
                Dim _ListResult As New List(Of Process)
                Try
                    Dim listProcess As Process() = Process.GetProcessesByName(SatelliteName, Environment.MachineName)

                    If Not IsNothing(listProcess) AndAlso listProcess.Length > 0 Then
                        Dim PathSatellite As String = Path.GetFullPath(Path.Combine(PathFiles.MainPath, String.Format("{0}.exe", SatelliteName)))
                        Dim CurrentPath As String

                        For Each _Process As Process In listProcess
                            Try
                                ' Reading MainModule can throw for processes this one cannot
                                ' inspect; those are skipped rather than added.
                                CurrentPath = Path.GetFullPath(_Process.MainModule.FileName)
                            Catch
                                Continue For
                            End Try
                            If CurrentPath.Equals(PathSatellite, StringComparison.OrdinalIgnoreCase) Then
                                _ListResult.Add(_Process)
                            End If
                        Next
                    End If

                Catch ex As Exception
                    Throw New Exception(String.Format("Error al buscar el producto activo. Código: {0}", ex.Message))
                End Try

                Return _ListResult
            End Function

            ''' <summary>
            ''' Copies the current files that belong to OldVersion into the satellite backup folder.
            ''' Only top-level files in the program folder whose names appear in the old version's
            ''' Archivos list are copied; subfolders and other files are not. Progress rises by an
            ''' equal share per file. A failure runs the update rollback from BackupFiles.
            ''' </summary>
            Public Function BackCurrentVersion() As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.BackupFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}

                Try
                    ' 6_ Respaldando versión actual
                    SetProgressStatus(_StatusStep, "Respaldando archivos")

                    If boolProcessCancelled Then Throw New Exception("Errores en proceso Backup")
                    If Not Directory.Exists(PathFiles.BackupSatelliteFullFolderName) Then Directory.CreateDirectory(PathFiles.BackupSatelliteFullFolderName)

                    Dim DirMainSatelite As New DirectoryInfo(PathFiles.MainPath)

                    ' Recuperamos los archivos del directorio principal del Satélite
                    Dim arrFiles As FileInfo() = DirMainSatelite.GetFiles()

                    ' Recuperamos la lista de archivos a controlar de la version a actualizar
                    Dim VersionInfo As Chk_Net.ProductsService.CLS_InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, OldVersion)

                    ' Recuperamos los archivos que intervienen en el proceso de actualización
                    Dim lisFile As New List(Of FileInfo)

                    ' With no record or no file list for the old version, lisFile stays empty and
                    ' nothing is copied, but the step still completes.
                    If Not VersionInfo Is Nothing AndAlso Not VersionInfo.Archivos Is Nothing AndAlso VersionInfo.Archivos.Length > 0 Then
                        For Each _FileInfo As FileInfo In arrFiles
                            ' The comparison ignores case, so an Archivos entry matches however
                            ' the file's name is cased on disk.
                            Dim _ArchivoVersion() As Chk_Net.ProductsService.CLS_ArchivoInfo = VersionInfo.Archivos.Where(Function(e) e.Nombre.Equals(_FileInfo.Name, StringComparison.OrdinalIgnoreCase)).ToArray
                            If Not _ArchivoVersion Is Nothing AndAlso _ArchivoVersion.Length > 0 Then lisFile.Add(_FileInfo)
                        Next
                    End If

                    ' Se calcula cuanto va a representar cada archivo copiado de los porcentaje de progreso
                    Dim ValueToAddProgress As Double = 100 / Math.Max(1, lisFile.Count)
                    ' Declared Object, so the running sum is a late-bound Double; with 3 files
                    ' each adds 33.33, and the reported values round to 33, 67 and 100.
                    Dim ProgressAmount As Object = 0

                    ' Iteramos los archivos de la versión para respaldarlos
                    For Each _File As FileInfo In lisFile
                        BackupFile(_File.FullName, PathFiles.BackupSatelliteFullFolderName)
                        ProgressAmount += ValueToAddProgress
                        _StatusStep.Status = CLS_Process.StatusStepType._Processing
                        ' Math.Round yields a Double whose string form Integer.Parse reads, e.g.
                        ' 66.67 becomes 67.
                        _StatusStep.ProgressAmount = Integer.Parse(Math.Round(ProgressAmount))
                        _StatusStep.Message = String.Format("Respaldando archivo {0}...", _File.Name)
                        SetProgressStatus(_StatusStep)
                    Next

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Respaldo de archivos realizado con éxito"
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    UpdateByRollbac(CLS_Process.StepTypeUpdate.BackupFiles)
                    Return False
                End Try

            End Function

            ''' <summary>
            ''' Copies one file into the backup folder, creating the folder as needed and
            ''' overwriting an older copy. Nothing happens when the source is missing, the folder
            ''' name is empty, or the backup path equals the source path (compared ignoring case).
            ''' </summary>
            Private Sub BackupFile(FullFileSouce As String, BackupFolder As String)
                ' Si el archivo existe
                If Not String.IsNullOrEmpty(BackupFolder) AndAlso File.Exists(FullFileSouce) Then
                    Dim ObjFile As New FileInfo(FullFileSouce)
                    If Not Directory.Exists(BackupFolder) Then Directory.CreateDirectory(BackupFolder)
                    Dim strBackupFile As String = Path.Combine(BackupFolder, ObjFile.Name)

                    ' Se revisa que ahora apunte a la carpeta de backup y que no tenga la misma ruta
                    If Not String.Compare(FullFileSouce, strBackupFile, True) = 0 Then

                        ' Se borra antes de copiarlo
                        If File.Exists(strBackupFile) Then File.Delete(strBackupFile)

                        ' Se copia el archivo
                        File.Copy(FullFileSouce, strBackupFile)
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Moves one file into the target folder and returns True only when it was moved. A DLL
            ''' first has its target deleted, so it always replaces the old one. Any other file is
            ''' moved only when the target name is free. Otherwise the new copy is deleted when
            ''' EnableBackupDB is True, and False is returned. Only moved names go into
            ''' SessionEndOK, so rollback pulls back only what this step brought in.
            ''' </summary>
            Private Function MoveFiles(FullFileSouce As String, BackupFolder As String, EnableBackupDB As Boolean, IsDLL As Boolean) As Boolean
                Dim booResul As Boolean
                If Not String.IsNullOrEmpty(BackupFolder) AndAlso File.Exists(FullFileSouce) Then
                    Dim ObjFile As New FileInfo(FullFileSouce)
                    If Not Directory.Exists(BackupFolder) Then Directory.CreateDirectory(BackupFolder)
                    Dim strBackupFile As String = Path.Combine(BackupFolder, ObjFile.Name)

                    ' Se revisa que ahora apunte a la carpeta destino y que no tenga la misma ruta
                    If Not String.Compare(FullFileSouce, strBackupFile, True) = 0 Then
                        ' Las DLLs se borran antes de moverlas
                        If IsDLL = True Then
                            ' File.Delete does not throw when the file is absent, so a DLL that is
                            ' new to the folder is simply moved.
                            File.Delete(strBackupFile)
                        End If
                        If File.Exists(strBackupFile) = False Then
                            ' Se mueve el archivo
                            File.Move(FullFileSouce, strBackupFile)
                            booResul = True
                        Else
                            If EnableBackupDB Then
                                File.Delete(FullFileSouce)
                            End If
                            booResul = False
                        End If
                    End If
                End If

                Return booResul
            End Function

            ''' <summary>
            ''' Zips the satellite backup folder into BackupFullFileName plus .zip and then deletes
            ''' the folder. If that zip already exists, a name with today's date is used. If that
            ''' one exists too, nothing is compressed and the folder stays, yet the step still
            ''' reports success.
            ''' </summary>
            Public Function CompressBackupFiles() As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}

                Try
                    ' 7_ Respaldando Versión Actual
                    SetProgressStatus(_StatusStep, "Comprimiendo archivos")

                    If boolProcessCancelled Then Throw New Exception("Errores en proceso Backup")
                    ' Versionamiento con historial
                    Dim FullFilePath As String = PathFiles.BackupFullFileName & ".zip"
                    If File.Exists(FullFilePath) Then
                        ' Example: with SAT_1.0.zip present, the new archive is SAT_1.0_ followed
                        ' by the date in yyyyMMdd form and .zip, so at most one extra archive per
                        ' day is written.
                        FullFilePath = String.Format("{0}_{1}.zip", PathFiles.BackupFullFileName.Replace(".zip", String.Empty), DateTime.Now.ToString("yyyyMMdd"))
                    End If
                    If Not File.Exists(FullFilePath) Then

                        Using _Zip As New ZipFile()
                            AddHandler _Zip.SaveProgress, AddressOf OnSaveProgress
                            ' AddDirectory stores the folder's content at the archive root, which
                            ' CleanBackupDir later extracts back into the same folder.
                            _Zip.AddDirectory(PathFiles.BackupSatelliteFullFolderName)
                            _Zip.Save(FullFilePath)
                        End Using

                        ' Se eliminan los archivos originales del proceso de compresión
                        Try
                            Dim bkSatelliteDirectoryInfo As New DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)
                            ' With the uncompressed copy gone, a later rollback must extract the
                            ' zip before RollbackBackupFiles can restore anything.
                            bkSatelliteDirectoryInfo.Delete(True)
                        Catch ex As Exception
                            Console.WriteLine(ex.Message)
                        End Try
                    End If
                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Compresión de archivos realizada con éxito"
                    SetProgressStatus(_StatusStep, _StatusStep.Message)
                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)
                    UpdateByRollbac(CLS_Process.StepTypeUpdate.CompressFiles)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Fires after each entry is written; e.g. 3 of 12 entries gives 25.
            ''' </summary>
            Private Sub OnSaveProgress(sender As Object, e As SaveProgressEventArgs)
                If e.EventType = ZipProgressEventType.Saving_AfterWriteEntry Then
                    Dim ProgressAmount As Integer = CInt((e.EntriesSaved * 100) / e.EntriesTotal)
                    Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = ProgressAmount, .Message = String.Format("Comprimiendo archivo {0}...", If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))}
                    SetProgressStatus(_StatusStep)
                End If
            End Sub

            ' Copia de la Base de Datos antes del proceso de actualizacion
            Public Function BackupDB(DoBackup As Boolean) As Boolean
                ' Backs up the project's databases when DoBackup is True. It requires ProyectInfo,
                ' checks the database connection, and runs BackupProject only when BackupCanBeDone
                ' accepts the project's server and database settings. When BackupCanBeDone
                ' refuses, no backup is made, yet the step still completes. With DoBackup False
                ' only the final message differs.
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.BackupDB, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}

                Try
                    SetProgressStatus(_StatusStep, String.Format("Respaldando base de datos"))

                    If boolProcessCancelled Then Throw New Exception("Errores en proceso Backup")

                    If DoBackup Then

                        ' ProyectInfo is needed only when a backup is actually requested.
                        If Me.ProyectInfo Is Nothing Then Throw New Exception("No se encontró información del Proyecto a restaurar (SetProject NOT FOUND).")

                        Dim _CheckBalProject As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                        Try
                            _StatusStep.ProgressAmount = 10
                            _StatusStep.Message = "Preparándose para respaldar datos activos..."
                            SetProgressStatus(_StatusStep)

                            _CheckBalProject.VerifyConnectionToProjectDatabases(Me.ProyectInfo)
                        Catch ex As Exception
                            ' The original error is replaced by a message directing the user to
                            ' the database administrator.
                            Throw New Exception("Error al actualizar base de datos, verifique con el Administrador de BD")
                        End Try

                        Dim BackupConnectionString As PROCNASA.BusinessLayer.CLS_Config99 = _CheckBalProject.GetConnectionStringsObject(Me.ProyectInfo)
                        ' The settings tested come straight from ProyectInfo; the connection
                        ' object built just above is used only by BackupProject.
                        If _CheckBalProject.BackupCanBeDone(Me.ProyectInfo.PasswordServer, Me.ProyectInfo.PasswordUser, Me.ProyectInfo.PasswordPassword, Me.ProyectInfo.EbookDatabase, Me.ProyectInfo.PasswordDatabase, Me.ProyectInfo.EstuderDatabase) Then

                            _StatusStep.ProgressAmount = 20
                            _StatusStep.Message = "Generando datos temporales para respaldar datos activos..."
                            SetProgressStatus(_StatusStep)
                            _CheckBalProject.BackupProject(BackupConnectionString)
                        End If
                    End If

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Backup de base de datos realizado con exito"
                    If Not DoBackup Then
                        _StatusStep.Message = String.Format("El proyecto no requiere copia de respaldo de base de datos")
                    End If
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)
                    UpdateByRollbac(CLS_Process.StepTypeUpdate.BackupDB)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Extracts the downloaded archive into the satellite's uncompressed folder,
            ''' overwriting whatever an earlier run left there. On failure, the install rollback
            ''' runs when ProcessToPerform is True and the update rollback otherwise, both starting
            ''' at UnzipSatellite.
            ''' </summary>
            Public Function unZipFile() As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.UnzipSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}

                Try
                    ' 8_ Descomprimiendo Nueva version
                    SetProgressStatus(_StatusStep, "Descomprimiendo archivos")

                    If boolProcessCancelled Then Throw New Exception("Errores en proceso Backup")
                    ' DownloadVersion left the verified archive here, so its absence means that
                    ' step did not run on this instance or the file was removed since.
                    If Not File.Exists(PathFiles.DownloadFullFileName) Then Throw New Exception("No se encontró el archivo descargado, no puede continuar con este proceso.")

                    Using Zip As ZipFile = ZipFile.Read(PathFiles.DownloadFullFileName)
                        AddHandler Zip.ExtractProgress, AddressOf OnExtractProgress
                        Zip.ExtractAll(PathFiles.UncompressedFullFolderName, ExtractExistingFileAction.OverwriteSilently)

                        Zip.Dispose()
                    End Using

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Descompresión de archivos realizada con éxito"
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    ' Rollback de instalación o de actualización
                    If Me.ProcessToPerform = True Then
                        RollByValidatePermissionRulesDependence(CLS_Process.StepTypeUpdate.UnzipSatellite)
                    Else
                        UpdateByRollbac(CLS_Process.StepTypeUpdate.UnzipSatellite)
                    End If

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Progress per extracted entry; e.g. 5 of 20 gives 25.
            ''' </summary>
            Private Sub OnExtractProgress(sender As Object, e As ExtractProgressEventArgs)
                If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                    Dim ProgressAmount As Integer = CInt((e.EntriesExtracted * 100) / e.EntriesTotal)
                    Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.UnzipSatellite, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = ProgressAmount, .Message = String.Format("Descomprimiendo archivo {0}...", If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))}
                    SetProgressStatus(_StatusStep)
                End If
            End Sub

            ''' <summary>
            ''' Moves the unpacked top-level files, then the top-level folders, into the program
            ''' folder. Files follow the private MoveFiles rules: DLLs are replaced, and other files
            ''' that already exist are kept. A folder moves only when no folder of that name exists
            ''' yet. Progress runs from 0 to 100 for files, then again for folders, and each moved
            ''' name is recorded in SessionEndOK for rollback.
            ''' </summary>
            Public Function MoveFiles() As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.MoveFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = "Actualizando versión..."}

                Try
                    ' 9_ Actualizando Versión
                    SetProgressStatus(_StatusStep, "Actualizando versión...")
                    If boolProcessCancelled Then Throw New Exception("Errores en proceso Backup")

                    Dim intProgreso As Double = 0

                    ' Obtiene la informacion para comparar el origen y destino
                    Dim objDirectoryInfo As New DirectoryInfo(PathFiles.UncompressedFullFolderName)

                    ' Se listan los Archivos para aumentar el progreso
                    Dim allFiles As FileInfo() = objDirectoryInfo.GetFiles()
                    Dim minValueFile As Double = 100 / Math.Max(1, allFiles.Count)
                    intProgreso = 0

                    ' Procesa los archivos
                    For Each fiArchivo As FileInfo In allFiles
                        ' No se incluye el archivo comprimido del satélite
                        If Not fiArchivo.Name = SatelliteName & ".zip" Then

                            Dim strExtension As String = ".dll"
                            ' The third argument is True for every file, so a non-DLL file that
                            ' already exists in the program folder is removed from the
                            ' uncompressed folder.
                            If MoveFiles(fiArchivo.FullName, PathFiles.MainPath, True, String.Equals(fiArchivo.Extension, strExtension, StringComparison.OrdinalIgnoreCase)) Then
                                ' SessionEndOK tells RollbackMoveFiles which names to pull back
                                ' out of the program folder.
                                SessionEndOK.Add(fiArchivo.Name)
                            End If
                        End If

                        ' Creamos el estado con el progreso
                        intProgreso += minValueFile
                        _StatusStep.Status = CLS_Process.StatusStepType._Processing
                        _StatusStep.ProgressAmount = CInt(intProgreso)
                        _StatusStep.Message = String.Format("Archivo actualizado {0}", fiArchivo.Name)
                        SetProgressStatus(_StatusStep, _StatusStep.Message)
                    Next

                    ' Procesa los directorios
                    Dim allDirectory As DirectoryInfo() = objDirectoryInfo.GetDirectories()
                    ' Example: 4 folders add 25 each, so the folder pass reports 25, 50, 75 and
                    ' 100 after the file pass already reached 100.
                    minValueFile = 100 / Math.Max(1, allDirectory.Count)
                    intProgreso = 0
                    For Each fiArchivo As DirectoryInfo In allDirectory
                        Dim strFolderDestino As String = PathFiles.MainPath & "\" & fiArchivo.Name
                        If Not Directory.Exists(strFolderDestino) Then

                            ' Se mueve la carpeta
                            Microsoft.VisualBasic.FileIO.FileSystem.MoveDirectory(fiArchivo.FullName, strFolderDestino)
                            ' Se Actualiza el estado
                            SessionEndOK.Add(fiArchivo.Name)
                        End If

                        ' Creamos el estado con el progreso
                        intProgreso += minValueFile
                        _StatusStep.Status = CLS_Process.StatusStepType._Processing
                        _StatusStep.ProgressAmount = CInt(intProgreso)
                        _StatusStep.Message = String.Format("Archivo actualizado {0}", fiArchivo.Name)
                        SetProgressStatus(_StatusStep, _StatusStep.Message)
                    Next

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Actualización de archivos realizada con éxito"
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)
                    ' Rollback de instalación o de actualización
                    If Me.ProcessToPerform = True Then
                        RollByValidatePermissionRulesDependence(CLS_Process.StepTypeUpdate.MoveFiles)
                    Else
                        UpdateByRollbac(CLS_Process.StepTypeUpdate.MoveFiles)
                    End If

                    Return False
                End Try

            End Function

            ''' <summary>
            ''' Runs the post-install actions named in the version's EJECUTAR_CHK rules; a version
            ''' without such rules completes at once. Otherwise the project's database connection is
            ''' checked and each rule is handled in turn. The literal "Nothing" only reports
            ''' completion, and SQLEXECUTE.dll verifies the project databases with user-driven
            ''' retries. Any other tool is started with substituted credentials and followed through
            ''' a named pipe. Any failure reports Error and starts the install or update rollback
            ''' from CHK.
            ''' </summary>
            Public Function ExecuteCHK() As Boolean
                Dim WatchTask As Task = Nothing
                Dim BD_Validada As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CHK, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = String.Empty}

                Try
                    ' 10_ Lanzando CHK
                    SetProgressStatus(_StatusStep, "Ejecutando Chequeo e Integración")
                    If boolProcessCancelled Then Throw New Exception("Errores en proceso Backup")

                    Dim ProcessInfo As New ProcessStartInfo()

                    ' When the caller passed no record, it is fetched here by name and new
                    ' version.
                    If Me.InstalacionInfo Is Nothing Then Me.InstalacionInfo = CLS_ProductsProcess.GetURLBySatelliteVersion(SatelliteName, NewVersion)

                    ' Verifica si requiere ejecutar CHK
                    If Me.InstalacionInfo.Reglas Is Nothing OrElse Me.InstalacionInfo.Reglas.Any(Function(e) e.Accion = Chk_Net.ProductsService.CLS_ReglaInfo.enumCLS_ReglaInfoAccion.EJECUTAR_CHK) = False Then
                        _StatusStep.Status = CLS_Process.StatusStepType._Completed
                        _StatusStep.ProgressAmount = 100
                        _StatusStep.Message = "No requiere lanzar CHK"
                        SetProgressStatus(_StatusStep, _StatusStep.Message)
                        Return True
                    End If

                    ' Valida la conexión con las bases de datos del proyecto
                    Try
                        Dim Seguridad_BAL As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        Seguridad_BAL.VerifyConnectionToProjectDatabases(Me.ProyectInfo)
                    Catch ex As Exception
                        ' The original error is replaced by a message directing the user to the
                        ' database administrator.
                        Throw New Exception("Error al actualizar base de datos principal, verifique con el Administrador de BD")
                    End Try

                    ' Ejecuta el CHK
                    For Each _Regla As Chk_Net.ProductsService.CLS_ReglaInfo In Me.InstalacionInfo.Reglas
                        If _Regla.Accion = Chk_Net.ProductsService.CLS_ReglaInfo.enumCLS_ReglaInfoAccion.EJECUTAR_CHK Then

                            ' Splits Parametros after the first ".dll": "TOOL.dll -u {USER}" gives
                            ' ParametrosInicial "TOOL.dll", and the rest becomes the argument
                            ' string.
                            Dim ParametrosInicial As String = _Regla.Parametros.Substring(0, _Regla.Parametros.IndexOf(".dll") + 4)

                            ' The literal text "Nothing" marks a rule with no tool to run; it only
                            ' reports completion.
                            If _Regla.Parametros.Trim.Equals("Nothing") Then
                                _StatusStep.Status = CLS_Process.StatusStepType._Processing
                                _StatusStep.ProgressAmount = 0
                                _StatusStep.Message = String.Format("Actualización en Satelite {0} Completa", Me.InstalacionInfo.Producto)
                                SetProgressStatus(_StatusStep, _StatusStep.Message)
                            Else
                                ' Exact, case-sensitive comparison of the tool name.
                                If ParametrosInicial.Equals("SQLEXECUTE.dll") Then

                                    Dim BalProject As New Global.LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
                                    Dim MensajeValidacion As String = String.Empty
                                    ' Repeats the database check until it succeeds or the user
                                    ' answers No. A No leaves BD_Validada False but neither stops
                                    ' the rule loop nor fails the step.
                                    Do
                                        Try
                                            ' A failing check keeps its exception text so the
                                            ' prompt can show it; a later False result without an
                                            ' exception shows the text kept from before.
                                            BD_Validada = BalProject.VerifyProjectDatabases(Me.ProyectInfo)
                                        Catch ex As Exception
                                            MensajeValidacion = ex.Message
                                        End Try
                                        If BD_Validada = True Then
                                            Exit Do
                                        End If
                                    Loop While MessageBox.Show(String.Format("Pueden existir Problemas en {0}, {1}; ¿Desea Validar nuevamente?", "la Base de Datos", MensajeValidacion), "Validar Base de datos", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
                                Else
                                    ' The arguments after the tool name, with {USER} and {PASS}
                                    ' replaced below.
                                    Dim FileCHK As String = _Regla.Parametros.Replace(ParametrosInicial, String.Empty).Trim()
                                    Dim Login_BD As String = "LORVAVEX"
                                    Dim Password_BD As String = "<password>"
                                    ' Recupera el usuario con los parámetros de bases de datos actualizados
                                    PROCNASA.[GLOBAL].gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByLogin_(Login_BD)
                                    ' Falls back to the first user when no user has the given
                                    ' login. The chosen user's own login and password then replace
                                    ' the defaults when present, and that user stays in the global
                                    ' user.
                                    If PROCNASA.[GLOBAL].gUsuario Is Nothing Then
                                        PROCNASA.[GLOBAL].gUsuario = PROCNASA.Classes.CLS_USUARIO.GetFirstUser()
                                    End If

                                    If Not PROCNASA.[GLOBAL].gUsuario.Login Is Nothing Then Login_BD = PROCNASA.[GLOBAL].gUsuario.Login
                                    If Not PROCNASA.[GLOBAL].gUsuario.Password Is Nothing Then Password_BD = PROCNASA.[GLOBAL].gUsuario.Password

                                    FileCHK = FileCHK.Replace("{USER}", Login_BD)
                                    FileCHK = FileCHK.Replace("{PASS}", Password_BD)

                                    Using Proc As New Process()
                                        ' The tool is resolved in the program folder, while its
                                        ' working directory is the current directory of this
                                        ' process.
                                        Dim _FileInfo As New FileInfo(String.Format("{0}\{1}", PathFiles.MainPath, ParametrosInicial))
                                        With ProcessInfo
                                            .FileName = _FileInfo.ToString()
                                            .WorkingDirectory = Environment.CurrentDirectory
                                            .Arguments = FileCHK
                                        End With
                                        Proc.StartInfo = ProcessInfo
                                        ' UseShellExecute must be False for standard output to be
                                        ' redirected.
                                        Proc.StartInfo.UseShellExecute = False
                                        Proc.StartInfo.RedirectStandardOutput = True
                                        Proc.Start()
                                        Proc.BeginOutputReadLine()

                                        Dim cts As New CancellationTokenSource()
                                        Dim token As CancellationToken = cts.Token
                                        Try

                                            ' Single-instance, message-mode pipe named pipeCHK.
                                            ' The started tool connects to it and sends status
                                            ' messages such as "<DescargarProducto> 45" or
                                            ' "<Error> text".
                                            Using pipeServer As New NamedPipeServerStream("pipeCHK", PipeDirection.InOut, 1, PipeTransmissionMode.Message)

                                                ' Watchdog: if nothing has connected after 10
                                                ' seconds, KillExplorer connects a throwaway client
                                                ' so WaitForConnection returns instead of blocking
                                                ' indefinitely.
                                                WatchTask = Task.Factory.StartNew(Sub()
                                                                                      Thread.Sleep(10000)
                                                                                      If Not token.IsCancellationRequested Then
                                                                                          KillExplorer()
                                                                                      End If
                                                                                  End Sub, token)

                                                pipeServer.WaitForConnection()
                                                ' Cancelling once a client is connected stops the
                                                ' watchdog from opening its throwaway client
                                                ' afterwards.
                                                cts.Cancel()

                                                Dim messageReceived As String = String.Empty
                                                Dim FullMessageReceived As String = String.Empty
                                                ' New Byte(1024) allocates 1025 bytes. Each read
                                                ' decodes the whole buffer as UTF-8, and the
                                                ' trailing zero characters are stripped once the
                                                ' message is complete. A new zeroed buffer is
                                                ' allocated after every read.
                                                Dim ByteBuffer() As Byte = New Byte(1024) {}
                                                Dim readCount As Short = 0

                                                Do
                                                    pipeServer.Read(ByteBuffer, 0, ByteBuffer.Length)
                                                    messageReceived = System.Text.Encoding.UTF8.GetString(ByteBuffer)
                                                    ByteBuffer = New Byte(ByteBuffer.Length - 1) {}
                                                    ' Counts reads; the test after the loop uses the
                                                    ' count to tell whether the tool reported anything.
                                                    readCount = CShort(readCount + 1)
                                                    If pipeServer.IsMessageComplete Then

                                                        FullMessageReceived = messageReceived.Replace(vbNullChar, String.Empty)

                                                        UpdateStatusCHK(FullMessageReceived, _StatusStep)

                                                        ' The loop ends only when a complete message has
                                                        ' been handled after the client disconnected.
                                                        If Not pipeServer.IsConnected Then
                                                            Exit Do
                                                        End If
                                                    End If
                                                Loop

                                                ' WatchTask is always assigned by now, so this rests
                                                ' on readCount: one read or fewer means the tool
                                                ' never reported. The CHK then fails with
                                                ' instructions to run it manually.
                                                If Not WatchTask Is Nothing AndAlso readCount <= 1 Then
                                                    Throw New Exception("No se ha podido validar el inicio de CHK. Para CONTROL PUNTO ejecute manualmente el CHK. Para Consola use el menú Ejecutar: CHK")
                                                End If

                                            End Using

                                        Catch ex As Exception
                                            ' Rewrapped so the message reaches the outer Catch,
                                            ' which reports it and starts the rollback.
                                            Throw New Exception(ex.Message)
                                        Finally

                                            ' Gives the tool up to 10 seconds to exit after the
                                            ' pipe work ends and kills it otherwise.
                                            Dim IsExisted As Boolean = Proc.WaitForExit(10000)

                                            If Not WatchTask Is Nothing AndAlso WatchTask.IsCompleted Then
                                                WatchTask.Dispose()
                                            End If

                                            If IsExisted = False Then
                                                Proc.Kill()
                                            End If

                                        End Try
                                    End Using
                                End If
                            End If
                        End If
                    Next

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Proceso CHK realizado exitosamente"
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    ' Rollback de instalación o de actualización
                    If Me.ProcessToPerform = True Then
                        RollByValidatePermissionRulesDependence(CLS_Process.StepTypeUpdate.CHK)
                    Else
                        UpdateByRollbac(CLS_Process.StepTypeUpdate.CHK)
                    End If

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Connects to pipeCHK for at most one second and disconnects. The watchdog uses it
            ''' only to release the server's WaitForConnection; errors are ignored.
            ''' </summary>
            Private Sub KillExplorer()
                Try
                    Dim p_Pipe As New NamedPipeClientStream("pipeCHK")
                    p_Pipe.Connect(1000)
                    p_Pipe.Dispose()
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' Interprets one pipe message. "&lt;DescargarProducto&gt; n" sets progress to n, with
            ''' a success text at 100 or more. "&lt;Error&gt; text" throws that text, which ends the
            ''' read loop and fails the CHK. Other messages are ignored, and a non-numeric progress
            ''' value also throws.
            ''' </summary>
            Private Sub UpdateStatusCHK(message As String, _StatusStep As StatusStep)

                If message.Contains("<DescargarProducto>") Then

                    Dim ProgressAmount As Integer = Integer.Parse(message.Replace("<DescargarProducto>", String.Empty).Trim())

                    _StatusStep.Status = CLS_Process.StatusStepType._Processing
                    _StatusStep.ProgressAmount = ProgressAmount
                    _StatusStep.Message = If(ProgressAmount >= 100, "Actualización finalizada con éxito", Nothing)
                    SetProgressStatus(_StatusStep)

                ElseIf message.Contains("<Error>") Then
                    Throw New Exception(message.Replace("<Error>", String.Empty).Trim())
                End If

            End Sub

            ''' <summary>
            ''' Cleans up after a successful run. It deletes everything in the download folder
            ''' except the newest archive per product and rewrites the local list of installed
            ''' satellite files. When both versions are known, it asks the server to clean up. A
            ''' failed server cleanup is only shown at 99 percent; the step still succeeds.
            ''' </summary>
            Public Function DeleteZip() As Boolean
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DeleteZip, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = "Eliminando descargas y respaldo"}

                Try
                    ' 11_ Eliminando Zip
                    SetProgressStatus(_StatusStep, "Eliminando parametros de instalación")

                    If Directory.Exists(PathFiles.DownloadFullFolderName) Then

                        Dim objDownloadDirectoryInfo As New DirectoryInfo(PathFiles.DownloadFullFolderName)
                        Dim allDownloadFiles As FileInfo() = objDownloadDirectoryInfo.GetFiles()
                        Dim allDownloadDirectory As DirectoryInfo() = objDownloadDirectoryInfo.GetDirectories()

                        ' Removes the newest archives from allDownloadFiles by reference, so the
                        ' deletion loops below skip them.
                        CleanOldDownloads(allDownloadFiles)

                        ' Se listan los archivos para incrementar el porcentaje de progreso
                        Dim ValueToAddProgress As Double = 100 / Math.Max(1, allDownloadFiles.Count + allDownloadDirectory.Count)
                        ' Example: 3 files and 1 folder to delete add 25 each.
                        Dim ProgressAmount As Object = 0

                        ' Archivos
                        For Each result As FileInfo In allDownloadFiles

                            File.Delete(result.FullName)

                            ProgressAmount += ValueToAddProgress
                            _StatusStep.Status = CLS_Process.StatusStepType._Processing
                            _StatusStep.ProgressAmount = CInt(ProgressAmount)
                            _StatusStep.Message = Nothing
                            SetProgressStatus(_StatusStep)

                        Next

                        ' Sub directorios
                        For Each result As DirectoryInfo In allDownloadDirectory
                            Directory.Delete(result.FullName, True)

                            ProgressAmount += ValueToAddProgress
                            _StatusStep.Status = CLS_Process.StatusStepType._Processing
                            _StatusStep.ProgressAmount = CInt(ProgressAmount)
                            _StatusStep.Message = Nothing
                            SetProgressStatus(_StatusStep)

                        Next

                    End If

                    ' Se eliminan los elementos asociados al Satelite
                    DeleteSatellites()

                    ' The server cleanup needs both versions; a blank OldVersion or NewVersion
                    ' skips it.
                    If Not String.IsNullOrWhiteSpace(Me.OldVersion) AndAlso Not String.IsNullOrWhiteSpace(Me.NewVersion) AndAlso Not CLS_ProductsProcess.DeleteProductoByWs(SatelliteName, OldVersion, NewVersion) Then
                        _StatusStep.Status = CLS_Process.StatusStepType._Processing
                        _StatusStep.ProgressAmount = 99
                        _StatusStep.Message = "No se pudo realizar el proceso de Limpieza al SERVIDOR"
                        SetProgressStatus(_StatusStep)
                    End If

                    _StatusStep.Status = CLS_Process.StatusStepType._Completed
                    _StatusStep.ProgressAmount = 100
                    _StatusStep.Message = "Proceso de limpieza realizado con éxito"
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return True

                Catch ex As Exception
                    _StatusStep.Status = CLS_Process.StatusStepType._Error
                    _StatusStep.Message = String.Format("Error en proceso: {0}", ex.Message)
                    SetProgressStatus(_StatusStep, _StatusStep.Message)

                    Return False
                End Try
            End Function

            ''' <summary>
            ''' Keeps only the highest version of each product's zip out of the deletion list. Files
            ''' named Product_vX.zip are grouped by the part before "_v" and compared as
            ''' System.Version: ABC_v1.10.zip beats ABC_v1.9.zip because 10 &gt; 9. Names without
            ''' "_v", and all other files, stay in the list and are deleted.
            ''' </summary>
            Private Sub CleanOldDownloads(ByRef allDownloadFiles() As FileInfo)
                Try
                    If Not allDownloadFiles Is Nothing AndAlso allDownloadFiles.Length > 0 Then

                        Dim ListCleaned As List(Of FileInfo) = allDownloadFiles.ToList

                        ' Matches ".zip" anywhere in the name, not only as the extension.
                        Dim ListZipSatInfo As List(Of FileInfo) = ListCleaned.FindAll(Function(e) e.Name.Contains(".zip"))

                        If Not ListZipSatInfo Is Nothing AndAlso ListZipSatInfo.Count > 0 Then

                            Dim ListZipSat As New List(Of String)
                            For Each _ZipSat As FileInfo In ListZipSatInfo
                                If _ZipSat.Name.Contains("_v") Then
                                    Dim Producto As String = _ZipSat.Name.Substring(0, _ZipSat.Name.IndexOf("_v"))

                                    If ListZipSat.Count > 0 AndAlso ListZipSat.Any(Function(e) e.Substring(0, e.IndexOf("_v")).Equals(Producto)) Then

                                        ' En caso de existir verifica que el elemento en la lista este actualizado
                                        Dim _ElementZipInList As String = ListZipSat.First(Function(e) e.Substring(0, e.IndexOf("_v")).Equals(Producto))
                                        ' The version text is what remains after removing the
                                        ' product name, "_v" and ".zip"; text that System.Version
                                        ' cannot parse throws, and the whole cleanup fails.
                                        Dim sysElementVersion As New Version(_ZipSat.Name.Replace(Producto, String.Empty).Replace("_v", String.Empty).Replace(".zip", String.Empty))
                                        Dim sysElementInListVersion As New Version(_ElementZipInList.Replace(Producto, String.Empty).Replace("_v", String.Empty).Replace(".zip", String.Empty))

                                        If sysElementVersion > sysElementInListVersion Then
                                            ' Se conserva solo la version superior
                                            ListZipSat.Remove(_ElementZipInList)
                                            ListZipSat.Add(_ZipSat.Name)
                                        End If

                                    Else
                                        ' Si la lista esta vacía o el elemento no fue agregado se agrega a la lista
                                        ListZipSat.Add(_ZipSat.Name)
                                    End If

                                End If
                            Next

                            ' Las versiones más recientes se excluyen de la limpieza
                            If Not ListZipSat Is Nothing AndAlso ListZipSat.Count > 0 Then
                                For Each newestZipName As String In ListZipSat
                                    ' Exact, case-sensitive name comparison.
                                    ListCleaned.RemoveAll(Function(e) e.Name.Equals(newestZipName))
                                Next
                            End If

                            ' Se convierte la lista depurada a arreglo para devolver el valor a la variable por referencia
                            allDownloadFiles = ListCleaned.ToArray()
                        End If
                    End If
                Catch ex As Exception
                    Throw New Exception(String.Format("Error al depurar archivos. Código: {0}", ex.Message))
                End Try
            End Sub

            ''' <summary>
            ''' Rewrites the local XML list of installed satellite files. It drops every entry for
            ''' SatelliteName, then adds one entry per file of InstalacionInfo with the record's
            ''' product and version and the file's own version.
            ''' </summary>
            Private Sub DeleteSatellites()

                Try
                    ' Recupera la lista de satelites instalados
                    Dim ListSatellites As List(Of CLS_ProductsDLL.SateliteInfo) = CLS_ProductsDLL.LoadXML
                    ' A missing list starts empty, so the current satellite's files are still
                    ' saved.
                    If ListSatellites Is Nothing Then ListSatellites = New List(Of CLS_ProductsDLL.SateliteInfo)

                    ' Depuracion de satelites de la lista
                    ListSatellites.RemoveAll(Function(e) e.NameSatelite = SatelliteName)

                    ' Agrega los archivos de la versión instalada
                    If Not InstalacionInfo.Archivos Is Nothing AndAlso InstalacionInfo.Archivos.Length > 0 Then
                        For Each _FileSatellite As Chk_Net.ProductsService.CLS_ArchivoInfo In InstalacionInfo.Archivos
                            Dim _LocalSatellite As New CLS_ProductsDLL.SateliteInfo
                            _LocalSatellite.NameSatelite = InstalacionInfo.Producto
                            _LocalSatellite.VersionSatelite = InstalacionInfo.Version
                            _LocalSatellite.NameDll = _FileSatellite.Nombre
                            _LocalSatellite.VersionDll = _FileSatellite.Version
                            ListSatellites.Add(_LocalSatellite)
                        Next
                    End If

                    CLS_ProductsDLL.SaveXML(ListSatellites)

                Catch ex As Exception
                    Throw New Exception(String.Format("Error al eliminar archivos de versiones anteriores. Código {0}", ex.Message))
                End Try

            End Sub

            ''' <summary>
            ''' Must run before any step that touches files, and again whenever SatelliteName,
            ''' OldVersion or NewVersion change.
            ''' </summary>
            Public Sub Initialize()
                PathFiles = New CLS_PathFiles(SatelliteName, OldVersion, NewVersion)
            End Sub

            ''' <summary>
            ''' Appends one line to the update log. Empty text is skipped, and write errors, such as
            ''' a missing Versions folder, are ignored.
            ''' </summary>
            Public Sub WriteOnLog(text As String)
                Try
                    If String.IsNullOrEmpty(text) Then Exit Sub
                    File.AppendAllText(PathFiles.LogFullFileName, String.Format("{0}{1}", text, Environment.NewLine))
                Catch
                End Try
            End Sub

            ''' <summary>
            ''' Stamps the status with satellite, target version and project. It sends the status as
            ''' a StepComplete event when a callback is set, and writes a timestamped log line when
            ''' LogMessage has text. Steps pass the same StatusStep object repeatedly, so listeners
            ''' receive one instance with changing values.
            ''' </summary>
            Public Sub SetProgressStatus(status As StatusStep, Optional LogMessage As String = Nothing)
                status.ProductName = SatelliteName
                status.Version = NewVersion
                If Not ProyectInfo Is Nothing Then status.ProyectId = ProyectInfo.Id

                ' Retorna los cambios del proceso.
                If Not CallBack Is Nothing Then
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = CLS_BackgroundCallBack.CallBackStep.StepComplete, .Obj = status})
                End If

                If Not String.IsNullOrWhiteSpace(LogMessage) Then WriteOnLog(String.Format("{0} ...............{1}", DateTime.Now.ToLocalTime(), LogMessage))
            End Sub

            ' Rollback del proceso de actualización en base a los pasos anteriores
            Private Sub UpdateByRollbac(e As CLS_Process.StepTypeUpdate)
                ' The update rollback walks back from the failed step through every earlier one.
                ' From MoveFiles or CHK it pulls moved files out and removes the unzipped folder.
                ' It then extracts the newest backup zip, returns the backed-up files to the
                ' program folder, and finally marks download and search undone. Example: a
                ' CompressFiles failure runs CleanBackupDir, RollbackBackupFiles and the two final
                ' marks.
                Me.boolDownloadCanceled = False

                Select Case e
                    Case CLS_Process.StepTypeUpdate.MoveFiles, CLS_Process.StepTypeUpdate.CHK
                        RollbackMoveFiles(SessionEndOK)
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.MoveFiles)
                        UpdateByRollbac(CLS_Process.StepTypeUpdate.UnzipSatellite)
                    Case CLS_Process.StepTypeUpdate.UnzipSatellite
                        CleanUnzipSatellite()
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.UnzipSatellite)
                        UpdateByRollbac(CLS_Process.StepTypeUpdate.CompressFiles)
                    ' BackupDB starts at the same point as CompressFiles because, in
                    ' UpdateSatellite, the files are already backed up and zipped before the
                    ' database backup.
                    Case CLS_Process.StepTypeUpdate.CompressFiles, CLS_Process.StepTypeUpdate.BackupDB
                        CleanBackupDir()
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.CompressFiles)
                        UpdateByRollbac(CLS_Process.StepTypeUpdate.BackupFiles)
                    Case CLS_Process.StepTypeUpdate.BackupFiles
                        RollbackBackupFiles()
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.BackupFiles)
                        UpdateByRollbac(CLS_Process.StepTypeUpdate.DownloadSatellite)
                    Case CLS_Process.StepTypeUpdate.DownloadSatellite, CLS_Process.StepTypeUpdate.KillProcess
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.DownloadSatellite)
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.SearchSatellite)
                End Select
            End Sub

            ' Rollback del proceso de instalación
            Private Sub RollByValidatePermissionRulesDependence(e As CLS_Process.StepTypeUpdate)
                ' The install rollback is shorter because an install takes no file backup. A
                ' failed move or CHK pulls the moved files back out; then the unzipped folder is
                ' removed, and the download too unless it is kept.
                Me.boolDownloadCanceled = False

                Select Case e
                    Case CLS_Process.StepTypeUpdate.UnzipSatellite
                        CleanUnzipSatellite()
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.KillProcess)
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.DownloadSatellite)
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.SearchSatellite)
                    Case CLS_Process.StepTypeUpdate.MoveFiles, CLS_Process.StepTypeUpdate.CHK
                        RollbackMoveFiles(SessionEndOK)
                        CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.BackupFiles)
                        RollByValidatePermissionRulesDependence(CLS_Process.StepTypeUpdate.UnzipSatellite)
                End Select
            End Sub

            ''' <summary>
            ''' Reports a step as undone: status Completed, progress 0 and the message "Proceso
            ''' deshecho".
            ''' </summary>
            Private Sub CancelRestoreStepPrevius(e As CLS_Process.StepTypeUpdate)
                Dim _StatusStep As New StatusStep With {.CurrentStep = e, .Status = CLS_Process.StatusStepType._Completed, .ProgressAmount = 0, .Message = "Proceso deshecho"}
                SetProgressStatus(_StatusStep)
            End Sub

            ''' <summary>
            ''' Sends a verification step as a VerificationStep event; without a callback the step
            ''' is dropped.
            ''' </summary>
            Public Sub SetRequirementStatus(status As StatusVerifyStep)
                If Not CallBack Is Nothing Then
                    CallBack.FireEvent(New CLS_BackgroundResponseInfo() With {.StepCustom = CLS_BackgroundCallBack.CallBackStep.VerificationStep, .Obj = status})
                End If
            End Sub

            ' ROLLBACK EN BASE A PASOS ANTERIORES
            Private Sub CleanUnzipSatellite()
                ' Removes the unpacked folder and, unless KeepDownloadedFile is set, the
                ' downloaded archive. Nothing is removed when the archive is already gone. The
                ' download step is marked undone in every case.
                Try
                    If File.Exists(PathFiles.DownloadFullFileName) Then
                        Try
                            ' Limpiando directorio generado al extraer el contenido del Zip descargado
                            If Directory.Exists(PathFiles.UncompressedFullFolderName) Then Directory.Delete(PathFiles.UncompressedFullFolderName, True)
                        Catch
                        End Try

                        ' Borramos el Zip del Satélite
                        If Not KeepDownloadedFile Then File.Delete(PathFiles.DownloadFullFileName)
                    End If

                Catch ex As Exception
                    Console.WriteLine(String.Format("Error al eliminar archivos descomprimidos. Código: {0}", ex.Message))
                Finally
                    CancelRestoreStepPrevius(CLS_Process.StepTypeUpdate.DownloadSatellite)
                End Try
            End Sub

            ''' <summary>
            ''' Moves each recorded name from the program folder back to the uncompressed folder, as
            ''' a file or as a folder. This frees those names so RollbackBackupFiles can restore the
            ''' old files.
            ''' </summary>
            Private Sub RollbackMoveFiles(ListarchivosDuplicados As List(Of String))

                Dim FileOriginPath As String
                Dim FileDestinyPath As String

                For Each _File As String In ListarchivosDuplicados

                    FileOriginPath = PathFiles.MainPath & "\" & _File
                    FileDestinyPath = PathFiles.UncompressedFullFolderName & "\" & _File
                    ' Devolver el archivo si existe
                    If File.Exists(FileOriginPath) Then
                        File.Move(FileOriginPath, FileDestinyPath)
                    ElseIf Directory.Exists(FileOriginPath) Then
                        Microsoft.VisualBasic.FileIO.FileSystem.MoveDirectory(FileOriginPath, FileDestinyPath)
                    End If

                Next

                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.DownloadSatellite, .Status = CLS_Process.StatusStepType._Completed, .ProgressAmount = 0, .Message = "Proceso deshecho"}
                SetProgressStatus(_StatusStep)
            End Sub

            ''' <summary>
            ''' Returns backed-up files to the program folder. A file moves back only where no file
            ''' of that name exists; otherwise the backup copy is deleted. Per-file errors are
            ''' ignored, and the backup folder is removed at the end. Example: a replaced DLL was
            ''' pulled out by RollbackMoveFiles, so its old copy moves back. A file the update did
            ''' not replace is still present, so its backup copy is discarded.
            ''' </summary>
            Private Sub RollbackBackupFiles()
                Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.BackupFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = 0, .Message = Nothing}

                Dim objDirectoryInfo As New DirectoryInfo(PathFiles.BackupSatelliteFullFolderName)

                If objDirectoryInfo.Exists Then

                    Dim allFiles As FileInfo() = objDirectoryInfo.GetFiles()
                    Dim intProgreso As Double
                    ' Progress falls from 100 by count/100 per file; e.g. 50 files lower it by 0.5
                    ' each and end at 75.
                    Dim singlePercent As Double = allFiles.Count / 100
                    intProgreso = 0

                    ' Procesa los archivos
                    For Each fiArchivo As FileInfo In allFiles

                        Dim strFileDestino As String
                        Try
                            strFileDestino = Path.Combine(PathFiles.MainPath, fiArchivo.Name)

                            ' Se revisa que el archivo destino no exista
                            If File.Exists(strFileDestino) Then
                                fiArchivo.Delete()
                            Else
                                fiArchivo.MoveTo(strFileDestino)
                            End If
                        Catch
                        End Try

                        intProgreso += singlePercent
                        _StatusStep.Status = CLS_Process.StatusStepType._Processing
                        _StatusStep.ProgressAmount = CInt(100 - intProgreso)
                        _StatusStep.Message = String.Format("Archivo Restaurado {0}", fiArchivo.Name)
                        SetProgressStatus(_StatusStep)

                    Next

                    ' Borrando la carpeta principal del backup
                    Try
                        objDirectoryInfo.Delete(True)
                    Catch
                    End Try

                End If

                _StatusStep.Status = CLS_Process.StatusStepType._Completed
                _StatusStep.ProgressAmount = 0
                _StatusStep.Message = "Proceso deshecho"
                SetProgressStatus(_StatusStep)

            End Sub

            ''' <summary>
            ''' Restores the backup folder from the newest zip, by creation time, whose name starts
            ''' with the backup prefix, so the dated zips from CompressBackupFiles are candidates
            ''' too. The zip's content is extracted into the satellite backup folder for
            ''' RollbackBackupFiles.
            ''' </summary>
            Private Sub CleanBackupDir()

                Try
                    Dim _FileZip As ZipFile
                    Dim BackupFullFolder As String = PathFiles.BackupFullFolderName
                    Dim BackupFullFile As String = PathFiles.BackupFullFileName
                    ' Se crea el directorio de backup
                    If Not Directory.Exists(BackupFullFolder) Then Directory.CreateDirectory(BackupFullFolder)

                    Dim objDirectoryInfo As New DirectoryInfo(BackupFullFolder)
                    ' GetFileNameWithoutExtension drops the text after the last dot, and this name
                    ' has no .zip: SAT_1.0 becomes SAT_1, so zips of other versions starting with
                    ' SAT_1 also match.
                    Dim strNameBackup As String = Path.GetFileNameWithoutExtension(Path.GetFileName(BackupFullFile))
                    ' Capturamos la lista de todos los archivos zip que se han creado
                    Dim backs As FileInfo() = objDirectoryInfo.GetFiles("*.zip", SearchOption.TopDirectoryOnly).Where(Function(e) e.Name.StartsWith(strNameBackup)).OrderByDescending(Function(e) e.CreationTime).ToArray
                    ' Caught below and only logged, so the rollback chain still continues to
                    ' RollbackBackupFiles.
                    If backs Is Nothing OrElse backs.Length <= 0 Then Throw New Exception("No se encontraron archivos de backup. Posiblemente no fueron creados.")

                    ' Seleccionamos el ultimo registro creado
                    BackupFullFile = backs(0).FullName

                    ' Si el archivo existe se extrae su contenido
                    If Directory.Exists(BackupFullFolder) AndAlso File.Exists(BackupFullFile) Then
                        _FileZip = ZipFile.Read(BackupFullFile)

                        Using _FileZip

                            ' Se definen los eventos de progreso
                            AddHandler _FileZip.ExtractProgress, AddressOf OnExtractProgressBackup

                            ' Se extraen los elementos del backup
                            _FileZip.ExtractAll(PathFiles.BackupSatelliteFullFolderName, ExtractExistingFileAction.OverwriteSilently)
                            _FileZip.Dispose()

                        End Using
                    End If

                    Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Completed, .ProgressAmount = 0, .Message = "Proceso deshecho"}
                    SetProgressStatus(_StatusStep)

                Catch ex As Exception
                    Console.WriteLine(String.Format("Error al recuperar backup satelite. Código: {0}.", ex.Message))
                End Try

            End Sub

            ''' <summary>
            ''' Progress counts down as entries are restored; e.g. 5 of 20 extracted gives 75.
            ''' </summary>
            Private Sub OnExtractProgressBackup(sender As Object, e As ExtractProgressEventArgs)
                If e.EventType = ZipProgressEventType.Extracting_AfterExtractEntry Then
                    Dim ProgressAmount As Integer = CInt(100 - Math.Round((e.EntriesExtracted * 100) / e.EntriesTotal))
                    Dim _StatusStep As New StatusStep With {.CurrentStep = CLS_Process.StepTypeUpdate.CompressFiles, .Status = CLS_Process.StatusStepType._Processing, .ProgressAmount = ProgressAmount, .Message = String.Format("Descomprimiendo archivo {0}...", If(e.CurrentEntry Is Nothing, Nothing, e.CurrentEntry.FileName))}
                    SetProgressStatus(_StatusStep)
                End If
            End Sub

            ''' <summary>
            ''' Satellite files paths
            ''' </summary>
            Public Class CLS_PathFiles
                Private _SatelliteName As String
                Private _OldVersion As String
                Private _NewVersion As String

                ''' <summary>
                ''' Holds folder name constants; the private byte exists because a Visual Basic
                ''' structure must declare at least one instance member.
                ''' </summary>
                Public Structure FolderName
                    Private _Reserved As Byte

                    Public Const Versions As String = "Versions"
                    Public Const Downloads As String = "Downloads"
                    Public Const Backup As String = "Backup"
                End Structure

                Public Const LorvavexSys As String = "Lorvavex.sys"

                Public Sub New(SatelliteName As String, OldVersion As String, NewVersion As String)
                    _SatelliteName = SatelliteName
                    _OldVersion = OldVersion
                    _NewVersion = NewVersion
                End Sub

                ' Log de la actualización
                Public ReadOnly Property LogFullFileName As String
                    Get
                        ' Example with program folder C:\App, satellite SAT and new version 2.0:
                        ' C:\App\Versions\Actualizacion_backup_SAT_2.0_ followed by today's date
                        ' in yyyyMMdd form, with no extension, so each day gets its own log.
                        Return Path.Combine(MainPath, FolderName.Versions, String.Format("{0}_{1}_{2}_{3}", "Actualizacion_backup", _SatelliteName, _NewVersion, Now.ToString("yyyyMMdd")))
                    End Get
                End Property

                Public ReadOnly Property MainPath As String
                    Get
                        ' The program's start folder, where the satellite's files live and where
                        ' backups and logs are kept.
                        Return Path.GetFullPath(Application.StartupPath)
                    End Get
                End Property

                Public ReadOnly Property AppDataMainPath As String
                    Get
                        ' Downloads go under the user's roaming application data in CHK_NET, not
                        ' under the program folder.
                        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CHK_NET")
                    End Get
                End Property

                Public ReadOnly Property DownloadFullFolderName As String
                    Get
                        Return Path.Combine(AppDataMainPath, FolderName.Versions, FolderName.Downloads)
                    End Get
                End Property

                Public ReadOnly Property DownloadFullFileName As String
                    Get
                        ' The downloaded archive has no .zip extension, e.g.
                        ' ...\CHK_NET\Versions\Downloads\SAT_2.0.
                        Return Path.Combine(DownloadFullFolderName, String.Format("{0}_{1}", _SatelliteName, _NewVersion))
                    End Get
                End Property

                Public ReadOnly Property UncompressedFullFolderName As String
                    Get
                        ' Unpacked beside the download, in a folder named after the satellite,
                        ' e.g. ...\CHK_NET\Versions\Downloads\SAT.
                        Return Path.Combine(AppDataMainPath, FolderName.Versions, FolderName.Downloads, _SatelliteName)
                    End Get
                End Property

                Public ReadOnly Property BackupFullFolderName As String
                    Get
                        Return Path.Combine(MainPath, FolderName.Versions, FolderName.Backup)
                    End Get
                End Property

                Public ReadOnly Property BackupSatelliteFullFolderName As String
                    Get
                        ' Loose backup copies before compression, e.g. C:\App\Versions\Backup\SAT.
                        Return Path.Combine(MainPath, FolderName.Versions, FolderName.Backup, _SatelliteName)
                    End Get
                End Property

                Public ReadOnly Property BackupFullFileName As String
                    Get
                        ' Named by the old version, e.g. C:\App\Versions\Backup\SAT_1.0;
                        ' CompressBackupFiles appends .zip to it.
                        Return Path.Combine(BackupFullFolderName, String.Format("{0}_{1}", _SatelliteName, _OldVersion))
                    End Get
                End Property

            End Class

        End Class

#End Region

#Region "Schema Class"
        ''' <summary>
        ''' A product extended with its target version and an update result, 2 for success and 3 for
        ''' failure, as set by the project-based update.
        ''' </summary>
        Public Class CLS_ProductInfo
            Inherits CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo

            Public Property NewVersion As String
            Public Property UpdateCompleted As Integer

            ''' <summary>
            ''' Copies every writable property of the source's runtime type onto a new instance by
            ''' reflection. Values are assigned as they are, so reference-typed properties are
            ''' shared with the source. NewVersion and UpdateCompleted keep their defaults unless
            ''' the source is itself a CLS_ProductInfo. A Nothing source throws with a wrapped
            ''' message.
            ''' </summary>
            Public Shared Function Convert(SourceObject As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProductoSatelliteInfo) As CLS_ProductInfo
                Try
                    If IsNothing(SourceObject) Then Throw New Exception("SourceObject no puede estar vacío.")

                    Dim DestinationObject As New CLS_ProductInfo()
                    Dim Propiedades As PropertyInfo() = SourceObject.GetType.GetProperties

                    If Not Propiedades Is Nothing AndAlso Propiedades.Length > 0 Then
                        For intPropiedad As Integer = 0 To Propiedades.Length - 1
                            Dim Propiedad As PropertyInfo = Propiedades(intPropiedad)
                            If Propiedad.CanWrite = False Then Continue For ' La propiedad sólo puede leerse, no se puede copiar
                            Propiedad.SetValue(DestinationObject, Propiedad.GetValue(SourceObject, Nothing), Nothing)
                        Next
                    End If

                    Return DestinationObject

                Catch ex As Exception
                    Dim message As String = String.Format("Error al convertir el objeto. Código: {0}", ex.Message)
                    Console.WriteLine(message)
                    Throw New Exception(message)
                End Try
            End Function
        End Class

        ''' <summary>
        ''' A project extended with its product list, the backup permission found during
        ''' verification, and whether it wants a database backup.
        ''' </summary>
        Public Class CLS_ProjectInfo
            Inherits CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo

            ' Productos del proyecto
            Public Property ProductsListInfo As List(Of CLS_ProductInfo)
            Public Property BackupPermission As Boolean

            ''' <summary>
            ''' Returns 2 when every product finished with 2, and 3 otherwise; a project with no
            ''' products counts as 2. Example: products marked 2, 3 and 2 give 3, and a product
            ''' still at 0 also gives 3.
            ''' </summary>
            Public ReadOnly Property UpdateCompleted As Integer
                Get
                    Dim UpdateComplete As Boolean = True
                    If Not Me.ProductsListInfo Is Nothing AndAlso Me.ProductsListInfo.Count > 0 Then
                        For Each _Product As CLS_ProductInfo In Me.ProductsListInfo
                            If Not _Product.UpdateCompleted = 2 Then
                                UpdateComplete = False
                                Exit For
                            End If
                        Next
                    End If

                    If Not UpdateComplete Then Return 3
                    Return 2
                End Get
            End Property

            ' Indica si el Proyecto requiere backup o no
            Public Property DoBackup As Boolean

            ''' <summary>
            ''' Same reflection copy as CLS_ProductInfo.Convert; ProductsListInfo, BackupPermission
            ''' and DoBackup keep their defaults unless the source is already this type.
            ''' </summary>
            Public Shared Function Convert(SourceObject As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) As CLS_ProjectInfo
                Try
                    If IsNothing(SourceObject) Then Throw New Exception("SourceObject no puede estar vacío.")

                    Dim DestinationObject As New CLS_ProjectInfo()
                    Dim Propiedades As PropertyInfo() = SourceObject.GetType.GetProperties

                    If Not Propiedades Is Nothing AndAlso Propiedades.Length > 0 Then
                        For intPropiedad As Integer = 0 To Propiedades.Length - 1
                            Dim Propiedad As PropertyInfo = Propiedades(intPropiedad)
                            If Propiedad.CanWrite = False Then Continue For ' La propiedad sólo puede leerse, no se puede copiar
                            Propiedad.SetValue(DestinationObject, Propiedad.GetValue(SourceObject, Nothing), Nothing)
                        Next
                    End If

                    Return DestinationObject

                Catch ex As Exception
                    Dim message As String = String.Format("Error al convertir el objeto. Código: {0}", ex.Message)
                    Console.WriteLine(message)
                    Throw New Exception(message)
                End Try
            End Function

        End Class
#End Region

#Region "Status Information"
        ''' <summary>
        ''' Payload of a StepComplete event: the pipeline step, its state and progress percentage,
        ''' plus the satellite, target version and project that SetProgressStatus fills in.
        ''' </summary>
        Public Class StatusStep
            Public Property ProyectId As Integer
            Public Property ProductName As String
            Public Property Version As String
            Public Property CurrentStep As CLS_Process.StepTypeUpdate
            Public Property Status As CLS_Process.StatusStepType
            Public Property ProgressAmount As Integer
            Public Property Message As String
        End Class

        ''' <summary>
        ''' Payload of a VerificationStep event for the requirement checks; ProductName is set only
        ''' by the dependency check.
        ''' </summary>
        Public Class StatusVerifyStep

            ' Producto relacionado en caso de error en algún requisito
            Public Property ProductName As String

            Public Property CurrentStep As CLS_Process.VerifySteps

            Public Property ProgressAmount As Integer

            Public Property Message As String

            Public Property Status As CLS_Process.StatusStepType
        End Class

#End Region

    End Class

End Namespace

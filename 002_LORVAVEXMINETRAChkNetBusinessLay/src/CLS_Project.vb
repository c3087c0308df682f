' Creates, copies, imports and verifies a project's three databases (pass, Estuder and Ebook) and
' reports progress while it does so. The actual database work is handed to the core-layer
' CLS_Project, to CLS_SMO and to other business objects. The methods here order those calls and
' set the globals CONFIG and gUsuario, which later calls read. Progress is shared state: one
' ProgressRow in ProgressTable takes every message and value, ImportLibraryProgressTable holds one
' row per database for ImportLibrary, and the Step counter lets a later VerifyProjectDatabases
' call skip earlier steps. Everything runs on the calling thread, and Application.DoEvents is
' called between steps so pending window messages can be processed.
Imports System.IO.Pipes
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.Data.GeneralTables
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess.EntityObjects

Public Class CLS_Project
    ''' <summary>
    ''' Builds the one progress row that every method here updates, starting at Value 0 with Maximum
    ''' 11 and an empty message, and adds it to the table. It then adds the three step rows that
    ''' ImportLibrary fills in.
    ''' </summary>
    Public Sub New()

        If ProgressTable Is Nothing Then
            ProgressTable = New ProgressTableDataTable
        End If

        ProgressRow = ProgressTable.NewProgressTableRow
        ProgressRow.Maximum = 11
        ProgressRow.Minimum = 0
        ProgressRow.Value = 0
        ProgressRow.Message = String.Empty

        ProgressTable.Rows.Add(ProgressRow)

        InitVCopyMinetraProgressTable()
    End Sub

    ''' <summary>
    ''' Passed on to the internal-book verification and to the assembly verification, so they report
    ''' into this same table.
    ''' </summary>
    Public Property ProgressTable As ProgressTableDataTable

    ''' <summary>
    ''' CreateProject and CopyProject overwrite Maximum on this row but never reset Value.
    ''' </summary>
    Public Property ProgressRow As ProgressTableRow

    Public Property ImportLibraryProgressTable As StepProgressTableDataTable

    ''' <summary>
    ''' Resume point for the connection-object overload of VerifyProjectDatabases. Blocks numbered
    ''' below it are skipped, and updtProggress adds one after each block that completes. It starts
    ''' at 0, so a fresh instance runs every block.
    ''' </summary>
    Public Property [Step] As Integer

    ''' <summary>
    ''' When set, updtProggress sends each new progress value over this pipe. Nothing here connects
    ''' it or disposes it.
    ''' </summary>
    Public Property namedPipeClientStream As NamedPipeClientStream

    ''' <summary>
    ''' Rejects a missing project and one whose Id is 0 or below. It then gets the project's
    ''' connection-string object from the core layer and runs the stepwise verification with it.
    ''' </summary>
    Public Function VerifyProjectDatabases(ByVal Project As CLS_ProjectInfo) As Boolean
        SetProgressMessage("Iniciando...")

        If Project Is Nothing OrElse Project.Id <= 0 Then
            Throw New Exception("No es un objeto de proyecto válido")
        End If

        Call SetProgressMessage("Verificando si se puede conectar a la cadena del proyecto")

        ' Lets the calling thread process pending window messages, so the new progress message can
        ' be shown before the slower work starts.
        Application.DoEvents()

        Dim bCO As CLS_Config99 = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetConnectionStringsObject(Project)

        Return VerifyProjectDatabases(bCO)
    End Function

    ''' <summary>
    ''' Runs 14 numbered blocks in order, and each block runs only when Step is at or below its
    ''' number. Each block that finishes calls updtProggress, which adds 1 to Step and 10 to Value.
    ''' Example: on a fresh instance Step is 0, so all 14 blocks run, Step ends at 14 and Value
    ''' rises by 140. If block 3 throws after blocks 1 and 2 finished, Step stays at 2, and the next
    ''' call skips block 1 and runs again from block 2.
    ''' </summary>
    Public Function VerifyProjectDatabases(ByVal ConnectionObject As CLS_Config99) As Boolean
        Dim iTotSteps As Integer = 14
        ' A value of 14 or more means an earlier call finished every block, so this call starts
        ' over at block 1.
        If [Step] >= iTotSteps Then
            [Step] = 1
        End If

        Dim iStep As Integer = 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Iniciando...")
            updtProggress()
        End If

        iStep = iStep + 1
        ' This one core-layer instance serves the backup, the three schema checks and the final
        ' library-table check below.
        Dim bP As CoreFoundation.Chk_Net.BusinessLayer.CLS_Project = New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Iniciando importación de libreria...")
            Application.DoEvents()
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Validando configuración...")

            ' A failed connection check throws before updtProggress runs, so Step stays at its
            ' earlier value and a retry runs this block again.
            If Not ConnectionObject.VerifyConnectionToDatabases Then
                Throw New Exception("No se puede conectar a las bases de datos configuradas")
            End If
            updtProggress()
        End If

        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Validando configuración...")
            ' Later blocks and other business objects read the global CONFIG, and the backup in
            ' block 5 receives it. A call that resumes past this block relies on CONFIG still
            ' holding the value from an earlier call.
            CONFIG = ConnectionObject
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            ' The backup is made only when a client configuration exists and has
            ' BackupNotification set. Any failure while reading that configuration or making the
            ' backup is ignored, and the block still counts as done.
            Try
                SetProgressMessage($"[{iStep}/{iTotSteps}] Realizando respaldo...")
                Application.DoEvents()
                Dim bL As CLS_ClientConfiguration = New CLS_ClientConfiguration()
                Dim bCfg As CLS_EstuderConfigurationInfo = bL.GetConfig
                If bCfg IsNot Nothing AndAlso bCfg.BackupNotification Then
                    bP.BackupProject(CONFIG)
                End If
            Catch
            End Try
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando ebook...")
            ' The schema checks in this block and the next two take the connection object passed
            ' in, not the global CONFIG.
            bP.VerifyEbookDatabaseSchema(ConnectionObject)
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando estudor...")
            bP.VerifyEstuderDatabaseSchema(ConnectionObject)
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando ciclo de firmas...")
            Dim ciclo As New CLS_CicloDeFirmasBAL()
            ciclo.VerificaPermisivoCicloFirmas()
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando Integradores...")
            Dim integratorConfig_BAL As New CLS_IntegratorConfig_BAL()
            integratorConfig_BAL.VerifyIntegratorPermits()
            updtProggress()
        End If

        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando base de usuarios...")
            bP.VerifyPasswordsDatabaseSchema(ConnectionObject)
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando contingencia de documento devuelto...")
            ' Loads the admin user into the global gUsuario only when no user is set yet. This
            ' happens before the internal-book verification and the returned-document trigger
            ' calls that follow.
            If gUsuario Is Nothing Then
                gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("admin")
            End If
            ' The verification object is given the shared progress table so that it writes into
            ' the same rows.
            Dim strSB As CLS_InternalBook_StructVerification = New CLS_InternalBook_StructVerification() With {.ProgressTable = ProgressTable}

            strSB.ExecuteBookVerification()
            Dim cicloDocDevuelto As New CLS_CicloDocDevueltoBAL()
            cicloDocDevuelto.VerifyDefaultTrigger()
            cicloDocDevuelto.DeleteFieldsIfExists()

            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando tablas comunes en la libreria...")
            ' Only the system connection string is passed here.
            bP.FinaleBookVerificationStruct(ConnectionObject.SystemConnectionString)
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Verificando versiones de assemblies...")
            ' The installed-assembly check also receives the shared progress table.
            CLS_AppExtAssemblyInfo.VerifyInstalledAssemblies(ProgressTable)
            updtProggress()
        End If
        iStep = iStep + 1
        If [Step] <= iStep Then
            SetProgressMessage($"[{iStep}/{iTotSteps}] Guardando versión del producto...")
            Dim productBL As New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo()
            ' Save is called without an entity here, unlike in CreateProject, which loads the
            ' entity, sets its version and passes it.
            productBL.Save()
            updtProggress()

        End If
        iStep = iStep + 1

        ' Reached only when no block threw. A failure always surfaces as an exception, and this
        ' method never returns False.
        Return True
    End Function

    ''' <summary>
    ''' Adds rows for steps 1 to 3, one for each database creation (pass, Estuder and Ebook), which
    ''' UpdtImportLibraryProgressTable later finds by step number. Any error is written to the
    ''' console and rethrown with only its message kept.
    ''' </summary>
    Private Sub InitVCopyMinetraProgressTable()
        Try
            If ImportLibraryProgressTable Is Nothing Then
                ImportLibraryProgressTable = New StepProgressTableDataTable
            End If

            Dim RowS As StepProgressTableRow

            RowS = ImportLibraryProgressTable.NewStepProgressTableRow
            RowS._Step = 1
            RowS.StepDescription = "Creando Password.mdf"
            ImportLibraryProgressTable.Rows.Add(RowS)

            RowS = ImportLibraryProgressTable.NewStepProgressTableRow
            RowS._Step = 2
            RowS.StepDescription = "Creando Estuder.mdf"
            ImportLibraryProgressTable.Rows.Add(RowS)

            RowS = ImportLibraryProgressTable.NewStepProgressTableRow
            RowS._Step = 3
            RowS.StepDescription = "Creando Ebook.mdf"
            ImportLibraryProgressTable.Rows.Add(RowS)
        Catch Ex As Exception
            Dim msg As String = String.Format("Error al crear la tabla FaseProgreso {0}", Ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Works only when the core layer accepts the project configuration. It then tries to create
    ''' each of the three databases in turn. A failure is recorded on that step's row with the
    ''' exception message and False, and the next database is still attempted. The method then
    ''' returns True even if every creation failed. When the configuration is rejected, the function
    ''' ends without a Return and so yields the Boolean default, False.
    ''' </summary>
    Public Function ImportLibrary(ByVal nProject As CLS_ProjectInfo, ByVal WindowsAuth As Boolean) As Boolean
        Dim n As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

        If n.ConfigurationIsValid(nProject, WindowsAuth) Then
            Try
                n.CreatePassDatabase(nProject)
                UpdtImportLibraryProgressTable(1, "Personas Creado completado", True)
            Catch ex As Exception
                UpdtImportLibraryProgressTable(1, ex.Message, False)
            End Try

            Try
                n.CreateEstuderDatabase(nProject)
                UpdtImportLibraryProgressTable(2, "Estuder Creado completado", True)
            Catch ex As Exception
                UpdtImportLibraryProgressTable(2, ex.Message, False)
            End Try

            Try
                n.CreateEbookDatabase(nProject)
                UpdtImportLibraryProgressTable(3, "Ebook Creado completado", True)
            Catch ex As Exception
                UpdtImportLibraryProgressTable(3, ex.Message, False)
            End Try

            Return True
        End If
    End Function

    Private Function UpdtImportLibraryProgressTable(ByVal [Step] As Integer, ByVal StepMessage As String, ByVal StepSuccess As Boolean) As Boolean
        ' Filters on the Step column by number, so step 2 gives the filter "Step = 2". Only the
        ' first matching row is updated, and when no row matches the table is left unchanged.
        Dim rR() As StepProgressTableRow = ImportLibraryProgressTable.Select(String.Format("Step = {0}", [Step]), String.Empty, DataViewRowState.CurrentRows)

        If rR IsNot Nothing AndAlso rR.Length > 0 Then
            With rR(0)
                .StepMessage = StepMessage
                .StepResult = StepSuccess
            End With
        End If

        ' Gives the window a chance to show the updated row before the next database creation
        ' starts.
        Application.DoEvents()

        Return True
    End Function

    ''' <summary>
    ''' For each database, its flag decides between creating it (a False result throws) and checking
    ''' the schema of the existing one. The method then writes the machine configuration, checks the
    ''' three database structures through CONFIG, registers the project with the license server, and
    ''' saves the license and the product version. It returns True or throws.
    ''' </summary>
    Public Function CreateProject(LicenseInfo As CLS_LicenseInfo, ByVal Project As CLS_ProjectInfo, ByVal CreatePassDatabase As Boolean, ByVal CreateEstuderDatabase As Boolean, ByVal CreateEbookDatabase As Boolean, ByVal LicenseServiceProxy As CLS_LicenseServiceProxy, ByVal WindowsAuth As Boolean) As Boolean
        Try
            ' Value is not reset here, so the increments below continue from whatever earlier
            ' calls left in it.
            ProgressRow.Maximum = 15
            ProgressRow.Message = "Iniciando..."

            Application.DoEvents()

            If Project Is Nothing Then
                Throw New Exception("No es un objeto de proyecto válido")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Validando configuración..."

            Application.DoEvents()

            Dim P As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

            ' When the configuration is rejected, the Else branch throws, and the Catch below
            ' wraps that exception too.
            If P.ConfigurationIsValid(Project, WindowsAuth) Then
                ProgressRow.Value += 1

                If CreatePassDatabase Then
                    ProgressRow.Message = "Creando Personas..."

                    Application.DoEvents()

                    If Not P.CreatePassDatabase(Project) Then
                        Throw New Exception("No se puede conectar a las bases de datos configuradas")
                    End If
                Else
                    ProgressRow.Message = "Verificando Personas..."

                    Application.DoEvents()

                    P.VerifyPasswordsDatabaseSchema(Project)
                End If

                ProgressRow.Value += 1

                If CreateEstuderDatabase Then
                    ProgressRow.Message = "Creando Estuder..."

                    Application.DoEvents()

                    If Not P.CreateEstuderDatabase(Project) Then
                        Throw New Exception("No se puede conectar a las bases de datos configuradas")
                    End If
                Else
                    ProgressRow.Message = "Verificando Estuder..."

                    Application.DoEvents()

                    P.VerifyEstuderDatabaseSchema(Project)
                End If

                ProgressRow.Value += 1

                If CreateEbookDatabase Then
                    ProgressRow.Message = "Creando Ebook..."

                    Application.DoEvents()

                    If Not P.CreateEbookDatabase(Project) Then
                        Throw New Exception("No se puede conectar a las bases de datos configuradas")
                    End If
                Else
                    ProgressRow.Message = "Verificando Ebook..."

                    Application.DoEvents()

                    P.VerifyEbookDatabaseSchema(Project)
                End If

                ProgressRow.Value += 1
                ProgressRow.Message = "Generando configuración del Equipo..."

                Application.DoEvents()

                ' CONFIG is built from the project, saved and read back before the structure
                ' checks, because those checks take their connection strings from it.
                CONFIG = P.GetConnectionStringsObject(Project)

                CONFIG.LoadXMLSchema()

                CONFIG.Save()
                CONFIG.Read()

                ProgressRow.Value += 1
                Application.DoEvents()

                ProgressRow.Message = "Verificando estructura del Ebook..."

                Application.DoEvents()

                P.EbookDatabaseVerification(CONFIG.SystemConnectionString)

                ProgressRow.Value += 1
                ProgressRow.Message = "Verificando estructura del Estudor..."

                Application.DoEvents()

                P.EstuderDatabaseVerification(CONFIG.EstuderConnectionString)

                ProgressRow.Value += 1
                ProgressRow.Message = "Verificando estructura del Servidor de claves..."

                Application.DoEvents()

                P.PassDatabaseVerification(CONFIG.PassConnectionString)

                ProgressRow.Value += 1

                ProgressRow.Message = "Validando informacion del usuario..."

                Application.DoEvents()

                ' Tries the admin login first, then the first user. If neither exists, the project
                ' cannot be finished and an exception stops it.
                gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("admin")

                If gUsuario Is Nothing Then
                    gUsuario = CLS_USUARIO.GetFirstUser
                End If

                If gUsuario Is Nothing Then
                    Throw New Exception("Debe definir al menos un usuario en la tabla de clabes(PERSONA.MDF)")
                End If

                ' Runs only after gUsuario has been confirmed non-null above.
                Dim strSB As CLS_InternalBook_StructVerification = New CLS_InternalBook_StructVerification() With {.ProgressTable = ProgressTable}

                strSB.ExecuteBookVerification()

                ProgressRow.Value += 1
                ProgressRow.Message = "Verificando tablas comunes Librería..."

                Application.DoEvents()

                P.FinaleBookVerificationStruct(CONFIG.SystemConnectionString)

                ProgressRow.Value += 1
                ProgressRow.Message = "Verificando ciclo de firmas..."
                Dim ciclo As New CLS_CicloDeFirmasBAL()
                ciclo.VerificaPermisivoCicloFirmas()

                ProgressRow.Value += 1
                ProgressRow.Message = "Verificando Integradores..."
                Dim integratorConfig_BAL As New CLS_IntegratorConfig_BAL()
                integratorConfig_BAL.VerifyIntegratorPermits()

                ProgressRow.Value += 1
                ProgressRow.Message = "Subiendo datos del proyecto al servidor de licencias..."

                Application.DoEvents()

                ' The license server assigns the project Id. It is written into Project and into
                ' CONFIG.ProjectCode, and CONFIG is saved again, before SaveLicenseToLocalServer
                ' receives the project carrying that Id.
                Project.Id = LicenseServiceProxy.CreateProject(Project)

                ProgressRow.Value += 1
                ProgressRow.Message = "Guardando referencia del proyecto en el servidor..."

                Application.DoEvents()

                CONFIG.ProjectCode = CStr(Project.Id)
                CONFIG.Save()

                ProgressRow.Value += 1
                ProgressRow.Message = "Guardando licencia del proyecto en el servidor..."
                Application.DoEvents()

                P.SaveLicenseToLocalServer(Project, LicenseInfo)

                ProgressRow.Value += 1
                ProgressRow.Message = "Guardando informacion del producto..."
                Application.DoEvents()

                Dim pInfBAL As New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo
                ' An existing product entity is reused and a new one is made only when none
                ' exists. Either way, only EstuderVersion is changed before the save.
                Dim pInfEO As CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo = pInfBAL.GetEntityObject()

                If pInfEO Is Nothing Then pInfEO = New CoreFoundation.Estuder.EntityObjects.CLS_ProductInfo

                pInfEO.EstuderVersion = "Chk.Net 5.2.2.5"

                pInfBAL.Save(pInfEO)

                ProgressRow.Value += 1

                Return True
            Else
                Throw New Exception("La configuración del proyecto no es válida")
            End If
        Catch Ex As Exception
            ' Every failure, including the invalid-configuration throw above, is rethrown as a new
            ' Exception with a prefix; for example, an invalid configuration yields "Error al
            ' crear el proyecto La configuración del proyecto no es válida". Only the message of
            ' the original exception is carried over.
            Dim msg As String = String.Format("Error al crear el proyecto {0}", Ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Returns the project Id issued by the license server, stored as CreateProject stores it
    ''' in TargetProjectInfo.Id and CONFIG.ProjectCode.
    ''' </summary>
    Public Function CopyProject(LicenseInfo As CLS_LicenseInfo, ByVal SourceProjectInfo As CLS_ProjectInfo, ByVal TargetProjectInfo As CLS_ProjectInfo, ByVal LicenseServiceProxy As CLS_LicenseServiceProxy, ByVal WindowsAuth As Boolean) As Integer
        ' Checks that both projects are given, that the source databases are reachable and that
        ' the target configuration is accepted. It then copies the three databases and sets up the
        ' target much as CreateProject does. Value is raised 16 times, once for each unit of the
        ' Maximum set here.
        Try
            ProgressRow.Maximum = 16
            ProgressRow.Message = "Iniciando..."

            Application.DoEvents()

            If SourceProjectInfo Is Nothing Then
                Throw New Exception("Debe indicar un proyecto origen")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Validando proyecto destino..."

            Application.DoEvents()

            If TargetProjectInfo Is Nothing Then
                Throw New Exception("Debe indicar un proyecto destino")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Validando conexión proyecto origen..."

            Application.DoEvents()

            Dim P As New CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

            If Not P.VerifyConnectionToProjectDatabases(SourceProjectInfo) Then
                Throw New Exception("No se pudo conectar al proyecto origen")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Validando configuración proyecto destino..."

            Application.DoEvents()

            ' A rejected target configuration is reported to the user as the target project
            ' already existing on the server.
            If Not P.ConfigurationIsValid(TargetProjectInfo, WindowsAuth) Then
                Throw New Exception("El proyecto a copiar ya existe en el servidor")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Copiando pass..."

            Application.DoEvents()

            ' Each copy pairs the server, user, password and database of the source with the same
            ' four fields of the target. A False result throws, so a later database is never
            ' copied after an earlier copy fails.
            Dim SMO As New CLS_SMO

            If Not SMO.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.PasswordServer, SourceProjectInfo.PasswordUser, SourceProjectInfo.PasswordPassword, SourceProjectInfo.PasswordDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.PasswordServer, TargetProjectInfo.PasswordUser, TargetProjectInfo.PasswordPassword, TargetProjectInfo.PasswordDatabase)) Then
                Throw New Exception("No se pudo copiar Personas")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Copiando estuder..."

            Application.DoEvents()

            If Not SMO.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.EstuderServer, SourceProjectInfo.EstuderUser, SourceProjectInfo.EstuderPassword, SourceProjectInfo.EstuderDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.EstuderServer, TargetProjectInfo.EstuderUser, TargetProjectInfo.EstuderPassword, TargetProjectInfo.EstuderDatabase)) Then
                Throw New Exception("No se pudo copiar el estuder")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Copiando ebook..."

            Application.DoEvents()

            If Not SMO.CopyDatabase(New CLS_SQLConnectionInfo(SourceProjectInfo.EbookServer, SourceProjectInfo.EbookUser, SourceProjectInfo.EbookPassword, SourceProjectInfo.EbookDatabase), New CLS_SQLConnectionInfo(TargetProjectInfo.EbookServer, TargetProjectInfo.EbookUser, TargetProjectInfo.EbookPassword, TargetProjectInfo.EbookDatabase)) Then
                Throw New Exception("No se pudo copiar el ebook")
            End If

            ProgressRow.Value += 1
            ProgressRow.Message = "Generando configuración del Equipo..."

            Application.DoEvents()

            ' From here on, CONFIG describes the target project, so every structure check below
            ' runs against the copied databases.
            CONFIG = P.GetConnectionStringsObject(TargetProjectInfo)

            CONFIG.LoadXMLSchema()

            CONFIG.Save()
            CONFIG.Read()

            ProgressRow.Value += 1
            Application.DoEvents()

            ProgressRow.Message = "Verificando estructura del Ebook..."

            Application.DoEvents()

            P.EbookDatabaseVerification(CONFIG.SystemConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando estructura del Estudor..."

            Application.DoEvents()

            P.EstuderDatabaseVerification(CONFIG.EstuderConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando estructura del servidor de clave..."

            Application.DoEvents()

            P.PassDatabaseVerification(CONFIG.PassConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Validando datos de usuario..."

            Application.DoEvents()

            ' Unlike CreateProject, there is no fallback to the first user and no check for a
            ' missing user before the book verification.
            gUsuario = CLS_USUARIO.GetUsuaurioByLogin_("admin")

            Dim strSB As CLS_InternalBook_StructVerification = New CLS_InternalBook_StructVerification() With {.ProgressTable = ProgressTable}

            strSB.ExecuteBookVerification()

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando tablas comunes Librería..."

            Application.DoEvents()

            P.FinaleBookVerificationStruct(CONFIG.SystemConnectionString)

            ProgressRow.Value += 1
            ProgressRow.Message = "Verificando info del producto..."

            Application.DoEvents()

            Dim productBL As New CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo()
            productBL.Save()

            ProgressRow.Value += 1
            ProgressRow.Message = "Subiendo datos del proyecto al servidor de licencias..."

            Application.DoEvents()

            ' The Id returned by the license server is stored in the target project and in CONFIG,
            ' and it is also the method's result.
            Dim pResult As Integer = LicenseServiceProxy.CreateProject(TargetProjectInfo)
            TargetProjectInfo.Id = pResult
            CONFIG.ProjectCode = CStr(pResult)
            CONFIG.Save()

            ProgressRow.Value += 1
            ProgressRow.Message = "Guardando licencia del proyecto en el servidor..."

            Application.DoEvents()

            P.SaveLicenseToLocalServer(TargetProjectInfo, LicenseInfo)

            ProgressRow.Value += 1

            Return pResult
        Catch Ex As Exception
            ' Wraps any failure as a new Exception with this prefix; only the original message is
            ' kept.
            Dim msg As String = String.Format("Error al copiar el proyecto {0}", Ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Advances one block of VerifyProjectDatabases by adding 10 to Value and 1 to Step. When a
    ''' pipe is set, it also sends "Backup" followed by the new Value, so a Value of 30 is sent as
    ''' "Backup30".
    ''' </summary>
    Private Sub updtProggress()
        ProgressRow.Value += 10
        [Step] = [Step] + 1
        Application.DoEvents()
        If namedPipeClientStream IsNot Nothing Then
            WriteString("Backup" & ProgressRow.Value.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Only the message changes here. Value and Step move only in updtProggress, so a block that
    ''' sets a message and then throws leaves the progress count where it was.
    ''' </summary>
    Private Sub SetProgressMessage(ByVal msg As String)
        ProgressRow.Message = msg
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Encodes with ASCII, so characters outside that range become question marks. The bytes are
    ''' written with no separator or length prefix, so consecutive values reach the reader as one
    ''' unbroken stream.
    ''' </summary>
    Private Sub WriteString(ByVal outputString As String)
        Dim outBuffer As Byte() = System.Text.Encoding.ASCII.GetBytes(outputString)
        namedPipeClientStream.Write(outBuffer, 0, outBuffer.Length)
    End Sub
End Class

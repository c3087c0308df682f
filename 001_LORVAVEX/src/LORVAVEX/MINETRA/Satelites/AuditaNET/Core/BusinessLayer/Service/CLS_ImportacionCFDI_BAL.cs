/*
 * Backs up, unpacks and imports the CFDI packages of one SAT download request, and tracks progress
 * in a list of steps. StartProcess checks the company RFC and the general configuration, loads the
 * request and builds the step list. StartWork then runs Extraction (local attachment and/or
 * central server backup), Importation (unzipping into DownloadZipPath plus the request id) and
 * RunAsyncImportation (XML import) in sequence on the calling thread. Each stage writes progress
 * into lstSteps through UpdateInfo, which indexes by list position, and saves status changes
 * through UpdateStatus. A timer polls the importer's progress during the import, and Completed
 * records the final status, reports success to the server and sends the result email.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Timers;
using System.Xml.Linq;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using Zip = Ionic.Zip;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Run state lives in fields: idSolicitud, the backup flags and lstSteps are set in
    /// StartProcess and read by every later stage and by the timer callback.
    /// </summary>
    public class CLS_ImportacionCFDI_BAL
    {
        #region Atributos
        /// <summary>
        /// m_isImporting is set before the import starts, and Completed uses it to choose Importada
        /// over Descargada.
        /// </summary>
        private bool m_isImporting = false, m_WithBackup = false;

        private CLS_Solicitud_BAL request_Bal = new CLS_Solicitud_BAL();
        private CLS_GeneralConfig_BAL generalConfig_BAL = new CLS_GeneralConfig_BAL();
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_GeneralConfig_Info genralConfig_Info;
        private CLS_CompaniaInfo companiaInfo;
        private CfdiImporter proccessCFDiImport;
        private CLS_ImportarCFDISATv2 importa;
        private string result = string.Empty;
        /// <summary>
        /// These flags come from TypeBackupZip and decide how many entries lstSteps holds, which in
        /// turn fixes every step index used with UpdateInfo.
        /// </summary>
        private bool localBackup, centralBackup, withBackup;
        private int countAllPackage;
        private CLS_SolicitudInfo request_Info;
        /// <summary>
        /// StartProcess replaces this with a 100 ms timer whose Elapsed handler polls the importer.
        /// </summary>
        private System.Timers.Timer timer = new System.Timers.Timer();
        /// <summary>
        /// The values 1 to 4 match the Paso numbers, not the positions in lstSteps.
        /// </summary>
        public enum Step { RespaldandoLocal = 1, RespaldandoCentral, Extrayendo, Importando }
        private int idSolicitud;
        /// <summary>
        /// Defaults to the application base directory; relative package paths, relative extraction
        /// paths and the log folder resolve against it.
        /// </summary>
        private string m_ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// Holds 2 to 4 steps in the order local, central, extract, import, and UpdateInfo
        /// addresses them by position.
        /// </summary>
        private List<StepProcess> lstSteps;
        private string m_LogIdentifier;
        /// <summary>
        /// Percentage already covered by earlier packages while unzipping, which ExtractProgress
        /// adds to the current package's share.
        /// </summary>
        private int progresoActual;
        #endregion

        #region Constructores
        public CLS_ImportacionCFDI_BAL()
        {

        }
        #endregion

        #region Propiedades
        public string ExecutionPath
        {
            get { return m_ExecutionPath; }
            set { m_ExecutionPath = value; }
        }

        public string LogIdentifier
        {
            get { return m_LogIdentifier; }
            set { m_LogIdentifier = value; }
        }
        #endregion

        #region Funciones
        /// <summary>
        /// Tiempo
        /// </summary>
        private void OnTimedEvent(object source, EventArgs e)
        {
            // Works out the index of the import step, which is always last: 3 with both backups, 2
            // with one, 1 with none. It copies the importer's progress and file message into that
            // step, and exceptions such as the importer not yet existing are ignored so the timer
            // keeps ticking.
            try
            {
                int maxSteps = 3;
                if (!localBackup)
                {
                    maxSteps--;
                }
                if (!centralBackup)
                {
                    maxSteps--;
                }

                UpdateInfo(maxSteps, proccessCFDiImport.GetProgress(), null, proccessCFDiImport.GetFileMessage());
                if (proccessCFDiImport.GetProgress() == 100)
                {
                    // Polling stops once the importer reports 100; Completed also stops the timer.
                    timer.Stop();
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Inicia proceso de importación CFDI
        /// </summary>
        /// <param name="SolicitudId"></param>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                idSolicitud = SolicitudId;

                Log("Se inicia el proceso de RESPALDO y EXTRACCIÓN de los CFDIs de tu contribuyente del SAT.");
                // Zero or negative ids are rejected before any configuration is loaded.
                if (idSolicitud <= 0)
                {
                    throw new Exception("Identificador de solicitud incorrecto, vuelve a intentar más tarde.");
                }

                Log("Validando configuración de Empresa");
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL companyBal = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                companiaInfo = companyBal.GetCompaniaInfo();
                if (companiaInfo == null)
                {
                    throw new Exception("No se encontró la configuración del archivo empresa.");
                }
                if (string.IsNullOrEmpty(companiaInfo.Rfc))
                {
                    throw new Exception("El siguiente archivo <Empresa> no contiene RFC.");
                }

                Log("Cargando Configuracion General.");
                genralConfig_Info = generalConfig_BAL.GetGeneralConfigInfo();

                Log("Establecer donde debe realizarse el RESPALDO.");
                // Ambas turns on both flags; Local alone gives localBackup true and centralBackup
                // false, so lstSteps will hold three steps.
                localBackup = genralConfig_Info.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Local || genralConfig_Info.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas;
                centralBackup = genralConfig_Info.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Centralizada || genralConfig_Info.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas;
                withBackup = localBackup || centralBackup;

                // Central backup needs server authorization for the company RFC, and this is
                // checked before any package is touched.
                if (centralBackup && !CLS_RequestService.CanBackupOnServer(companiaInfo.Rfc))
                {
                    throw new Exception("No puede respaldar CFDIs en el servidor central porque no está autorizado, por favor reinicie su sistema.");
                }

                Log($"Respaldar en disco local {(localBackup ? "SÍ" : "NO")}, Respaldar en disco central {(centralBackup ? "SÍ" : "NO")}");
                // DownloadZipPath is the base of the extraction folder used by Importation, so a
                // blank value stops the run here.
                if (string.IsNullOrWhiteSpace(genralConfig_Info.DownloadZipPath))
                {
                    throw new Exception("No se encontró ruta para guardar paquetes respaldados.");
                }

                Log("Cargando información");
                // GetRequest must run before StartWork, which throws if request_Info is missing or
                // has a non-positive Id.
                GetRequest();
                GetSteps();

                // A new timer is created for each run and stays disabled until RunAsyncImportation
                // enables it, so it does not fire before the import.
                timer = new System.Timers.Timer();
                timer.Interval = 100;
                timer.Elapsed += OnTimedEvent;

                StartWork();
                Log("Todo correcto, comienza extracción de los CFDIs de tu cliente.");
            }
            catch (Exception ex)
            {
                Log($"Error al obtener todas las descargas: {ex.Message}");
                throw ex;
            }
            finally
            {
                // Runs on both success and failure and closes this run's log entries.
                Log("Petición finalizada" + Environment.NewLine);
            }
        }

        private void StartWork()
        {
            m_WithBackup = true;
            if (request_Info == null || request_Info.Id <= 0)
            {
                throw new Exception("Intenta obtener solicitud a través del método GetRequest.");
            }

            var info = request_Info;
            try
            {
                // Rebuilds the step list so that every step starts at zero progress.
                GetSteps();
                List<string> zipsToProcess = new List<string>();
                CLS_Descarga_BAL downloadBal = new CLS_Descarga_BAL();
                List<CLS_DescargaInfo> downloads = new List<CLS_DescargaInfo>();
                // The filter picks this request's downloads whose SAT web service status is not
                // Error. Single quotes in IdSolicitud are doubled so the value stays inside the
                // quoted literal.
                string filter = $"ESTATUSSATWS <> {(int)CLS_SolicitudInfo.Estatus.Error} AND {CLS_DescargaInfo.FieldNames.IdSolicitud} = '{info.IdSolicitud?.Replace("'", "''")}'";
                downloads = downloadBal.GetEntityObjectByFilter(filter);
                if (downloads != null && downloads.Count > 0)
                {
                    foreach (var item in downloads)
                    {
                        // Relative package paths are resolved against ExecutionPath before backup
                        // and extraction read them.
                        item.RutaZip = GetFullPath(item.RutaZip);
                    }
                }
                // The three stages run in order, each on the previous result, and an exception in
                // any of them skips the rest.
                zipsToProcess = Extraction(ref info, downloads);
                string savedPath = Importation(ref info, zipsToProcess);
                RunAsyncImportation(ref info, savedPath);
            }
            catch (Exception ex)
            {
                // Maps an in-progress status to its failed counterpart, so Extrayendo becomes
                // ExtraccionFallida; any other status is saved unchanged. Only the Descargando
                // case writes the error into the first step.
                switch (info.EstatusAuditaNET)
                {
                    case CLS_SolicitudInfo.Estatus.Descargando:
                        info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.DescargaFallida;
                        UpdateInfo(0,0, "Descargando ...", ex.Message);
                        break;
                    case CLS_SolicitudInfo.Estatus.Extrayendo:
                        info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ExtraccionFallida;
                        break;
                    case CLS_SolicitudInfo.Estatus.Importando:
                        info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ImportacionFallida;
                        break;
                    case CLS_SolicitudInfo.Estatus.Recuperando:
                        info.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.RecuperacionFallida;
                        break;
                }
                UpdateStatus(ref info, info.EstatusAuditaNET);
                m_WithBackup = false;
            }
        }

        private void Completed(RunWorkerCompletedEventArgs e)
        {
            // A cancelled run only logs and m_WithBackup is cleared; no status is saved.
            if (e.Cancelled)
            {
                Log("El proceso fue cancelado.");
                m_WithBackup = false;
                return;
            }

            // With an error only a log line is written; status, server notice and email are not
            // updated.
            if (e.Error != null)
            {
                Log($"Error al procesar extracción e importación, mensaje: {e.Error.Message}.");
                m_WithBackup = false;
            }
            else
            {
                Log("Se finaliza extracción e importación.");
                result = e.Result.ToString();
                // Same import-step index as in OnTimedEvent.
                int maxSteps = 3;
                if (!localBackup)
                {
                    maxSteps--;
                }
                if (!centralBackup)
                {
                    maxSteps--;
                }
                // An empty result means success: the step gets progress 100 and a success text.
                // Otherwise progress -1 keeps the last value and the result text becomes the
                // message.
                UpdateInfo(maxSteps, string.IsNullOrWhiteSpace(result) ? 100 : -1, string.IsNullOrWhiteSpace(result) ? "200 Extracción correcta!" : "Error", string.IsNullOrWhiteSpace(result) ? "Éxito" : result);
                timer.Stop();
                var info = request_Info;

                // Only a successful run is reported to the server here.
                if (string.IsNullOrWhiteSpace(result))
                {
                    new CLS_RequestService().UpdateStatusRequestOnServer(info, "Paquete descargado y extraído correctamente.");
                }
                // Any result text gives ImportacionFallida; otherwise the status is Importada when
                // the import stage was reached, else Descargada.
                UpdateStatus(ref info, !string.IsNullOrWhiteSpace(result) ? CLS_SolicitudInfo.Estatus.ImportacionFallida : m_isImporting ? CLS_SolicitudInfo.Estatus.Importada : CLS_SolicitudInfo.Estatus.Descargada);

                GetRequest();
                // The email gets the import summary when an importer exists, plus a flag that
                // marks the run as failed.
                CLS_ResultSATProcess_BAL.sendEmail(result, info, importa?.GetResumenImport(), !string.IsNullOrWhiteSpace(result));
                m_WithBackup = false;
            }
        }

        /// <summary>
        /// Obtiene la solicitud
        /// </summary>
        private void GetRequest()
        {
            // Without a positive id the previous request_Info is kept.
            if (idSolicitud > 0)
            {
                request_Info = request_Bal.GetEntityObject(idSolicitud, GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
        }

        private void GetSteps()
        {
            // Steps are added in a fixed order and the optional backup steps are left out, so
            // positions shift. With only central backup, index 0 is RespaldandoCentral and index 1
            // is Extrayendo.
            List<StepProcess> _lstSteps = new List<StepProcess>();
            if (localBackup)
            {
                _lstSteps.Add(new StepProcess()
                {
                    Paso = 1,
                    Descripcion = Step.RespaldandoLocal,
                    Progreso = 0,
                    Estatus = "Pendiente",
                    Mensaje = string.Empty
                });
            }
            if (centralBackup)
            {
                _lstSteps.Add(new StepProcess()
                {
                    Paso = 2,
                    Descripcion = Step.RespaldandoCentral,
                    Progreso = 0,
                    Estatus = "Pendiente",
                    Mensaje = string.Empty
                });
            }
            _lstSteps.Add(new StepProcess()
            {
                Paso = 3,
                Descripcion = Step.Extrayendo,
                Progreso = 0,
                Estatus = "Pendiente",
                Mensaje = string.Empty
            });
            _lstSteps.Add(new StepProcess()
            {
                Paso = 4,
                Descripcion = Step.Importando,
                Progreso = 0,
                Estatus = "Pendiente",
                Mensaje = string.Empty
            });
            // The list is swapped in as a whole at the end, so the timer callback never sees a
            // partly built list.
            lstSteps = _lstSteps;
        }

        /// <summary>
        /// Respalda y Extrae paquetes
        /// </summary>
        /// <param name="Solicitud"></param>
        /// <param name="downloads"></param>
        /// <returns></returns>
        private List<string> Extraction(ref CLS_SolicitudInfo Solicitud, List<CLS_DescargaInfo> downloads)
        {
            // Index 0 is the local backup step whenever localBackup is on.
            int maxSteps = 0;
            List<string> zipToProcess = new List<string>();
            if (localBackup)
            {
                Log("Guardando paquetes localmente");
                double currentProgress = 0;

                foreach (var item in downloads)
                {
                    maxSteps = 0;
                    UpdateInfo(maxSteps, (int)currentProgress, "Extrayendo", $"Guardando paquete {item.IdPaquete}");
                    SaveAsAttach(item.RutaZip, item.IdPaquete, Solicitud.Id, Solicitud.IdSolicitud);
                    // Progress grows by an equal share per package. With 3 packages the step shows
                    // 0, 33 and 66 before each save, because the cast truncates, and then 100 at
                    // the end. An empty list skips the loop, so the division never runs.
                    currentProgress += 100.00 / downloads.Count;
                }

                UpdateInfo(maxSteps, 100, "200 OK", "Paquetes guardados exitosamente");
            }

            if (centralBackup)
            {
                Log("Envíando paquetes hacia el servidor central.");
                double currentProgress = 0;
                foreach (var item in downloads)
                {
                    // The central step sits at index 1 after a local step, or at 0 when there is
                    // no local step.
                    maxSteps = 1;
                    if (!localBackup)
                    {
                        maxSteps--;
                    }

                    UpdateInfo(maxSteps, (int)currentProgress, @"Extrayendo", $"Realizando respaldo en el servidor central el paquete {item.IdPaquete}");

                    int attempt = 0;
                    bool success = false;
                    string backupError = string.Empty;
                    // Each package gets up to three attempts. If all three fail, the last error is
                    // thrown and the remaining packages are not backed up.
                    while (attempt < 3 && !success)
                    {
                        backupError = SavePackageBackOnCentralServer(item);
                        success = string.IsNullOrEmpty(backupError);
                        attempt++;
                    }
                    if (!success)
                    {
                        throw new Exception($"Error al respaldar el paquete {item.IdPaquete} en el servidor central: {backupError}");
                    }
                    currentProgress += 100.00 / downloads.Count;
                }
                UpdateInfo(maxSteps, 100, "200 OK", "Paquetes guardados exitosamente");
            }

            // Reached only when every requested backup has succeeded; the returned paths keep the
            // order of downloads.
            new CLS_RequestService().UpdateStatusRequestOnServer(Solicitud, "Paquetes de la petición extraidos exitosamente.");
            foreach (var item2 in downloads)
            {
                zipToProcess.Add(item2.RutaZip);
            }
            return zipToProcess;
        }

        private string Importation(ref CLS_SolicitudInfo Solicitud, List<string> ZipsToProcess)
        {
            int maxSteps;

            //Dejar así ya que aveces la ruta del sistema puede estar en blanco y mandaba la extracción en c:/windows
            string path = genralConfig_Info.DownloadZipPath;

            string ExtractLocationPath = GetFullPath(Path.Combine(path, Solicitud.IdSolicitud));

            // Index of the extraction step: 2 with both backups, 1 with one, 0 with none.
            maxSteps = 2;
            if (!localBackup)
            {
                maxSteps--;
            }
            if (!centralBackup)
            {
                maxSteps--;
            }
            // Stored for ExtractProgress, which divides each package's progress by this count.
            countAllPackage = ZipsToProcess.Count;

            Log("Se establece la ruta País + RFC + Id Solicitud");

            // Extraction is skipped only when the request is in a failed state other than
            // ExtraccionFallida (see Wait); in that case the step is simply marked 100.
            if (Wait(Solicitud.EstatusAuditaNET, CLS_SolicitudInfo.Estatus.Extrayendo))
            {
                UpdateStatus(ref Solicitud, CLS_SolicitudInfo.Estatus.Extrayendo);

                progresoActual = 0;
                foreach (var item in ZipsToProcess)
                {
                    Log("Descomprimiendo " + item);

                    // Progress -1 leaves the value untouched while the status is set.
                    UpdateInfo(maxSteps, -1, "200 OK", null);

                    // Checked for each package; CreateDirectory also creates any missing parent
                    // folders.
                    if (!Directory.Exists(ExtractLocationPath))
                    {
                        Directory.CreateDirectory(ExtractLocationPath);
                    }

                    Log($"Se establece la ruta {ExtractLocationPath}");
                    // All packages extract into the same folder and existing files are overwritten
                    // without notice, so a later package wins when file names repeat.
                    using (Zip.ZipFile zip = Zip.ZipFile.Read(item))
                    {
                        zip.ExtractProgress += ExtractProgress;
                        zip.ExtractAll(ExtractLocationPath, Zip.ExtractExistingFileAction.OverwriteSilently);
                    }

                    // Integer share per package: with 3 packages, progresoActual goes 0, 33, 66.
                    // The last ExtractProgress values therefore stop near 99, and the final
                    // UpdateInfo sets 100.
                    progresoActual += 100 / countAllPackage;
                }
            }
            else
            {
                UpdateInfo(maxSteps, 100, null, null);
            }

            // The step message shows the folder path before it is resolved, while the return value
            // is the resolved path.
            UpdateInfo(maxSteps, 100, "200 OK", Path.Combine(path, Solicitud.IdSolicitud));

            return ExtractLocationPath;
        }

        private void RunAsyncImportation(ref CLS_SolicitudInfo Solicitud, string xmlFilesPath)
        {
            Log("Iniciando proceso de importación");
            // Set before the import so that Completed reports Importada on success.
            m_isImporting = true;
            UpdateStatus(ref Solicitud, CLS_SolicitudInfo.Estatus.Importando);

            int maxSteps = 3;
            if (!localBackup)
            {
                maxSteps--;
            }

            if (!centralBackup)
            {
                maxSteps--;
            }

            UpdateInfo(maxSteps, 0, "Extrayendo", "Iniciando proceso de importación");
            // The timer callback reads progress and file messages from this object.
            proccessCFDiImport = new CfdiImporter();
            proccessCFDiImport.SetWorkingDirectory(ExecutionPath);
            proccessCFDiImport.SetXmlFolder(xmlFilesPath);
            proccessCFDiImport.SetProgress(0);
            proccessCFDiImport.SetRequestInfo(Solicitud);
            // Polling starts now. The import below runs synchronously on this thread, while
            // Elapsed fires on thread-pool threads.
            timer.Enabled = true;
            timer.Start();
            string result = string.Empty;
            // Any exception becomes result text, so Completed treats it as a failed import instead
            // of letting it escape.
            try
            {
                importa = new CLS_ImportarCFDISATv2(string.Empty) { ActiveResume = true };
                result = importa.StartImport(Solicitud, xmlFilesPath);
            }
            catch (Exception ex)
            {
                result = ex.Message;
            }

            // The completion args are built directly with the result and with no error or
            // cancellation, so Completed always takes its result branch here.
            Completed(new RunWorkerCompletedEventArgs(result, null, false));
        }

        /// <summary>
        /// Verifica espera de estatus
        /// </summary>
        /// <param name="CurrentState"></param>
        /// <param name="WishState"></param>
        /// <returns></returns>
        private bool Wait(CLS_SolicitudInfo.Estatus CurrentState, CLS_SolicitudInfo.Estatus WishState)
        {
            // Returns false only when the request is in a failed state and the wished state is a
            // different stage. ImportacionFallida with Extrayendo gives false, ExtraccionFallida
            // with Extrayendo gives true, and any state that is not failed gives true.
            switch (CurrentState)
            {
                case CLS_SolicitudInfo.Estatus.DescargaFallida:
                    return WishState == CLS_SolicitudInfo.Estatus.Descargando;
                case CLS_SolicitudInfo.Estatus.ExtraccionFallida:
                    return WishState == CLS_SolicitudInfo.Estatus.Extrayendo;
                case CLS_SolicitudInfo.Estatus.ImportacionFallida:
                    return WishState == CLS_SolicitudInfo.Estatus.Importando;
                case CLS_SolicitudInfo.Estatus.RecuperacionFallida:
                    return WishState == CLS_SolicitudInfo.Estatus.Recuperando;
                default:
                    return true;
            }
        }

        /// <summary>
        /// Actualiza estatus
        /// </summary>
        /// <param name="Solicitud"></param>
        /// <param name="State"></param>
        private void UpdateStatus(ref CLS_SolicitudInfo Solicitud, CLS_SolicitudInfo.Estatus State)
        {
            // The waiting check is read before the status is overwritten, because the old value is
            // lost afterwards.
            bool waiting = Solicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaDescarga || Solicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaRecuperacion;
            Solicitud.EstatusAuditaNET = State;
            request_Bal.Save(Solicitud);
            if (waiting)
            {
                // Priority is removed only for requests that were queued in a waiting state.
                request_Bal.RemovePriority(Solicitud.Id);
            }

            // Refreshes request_Info from storage; the caller's reference still points to the
            // object it passed in.
            GetRequest();
        }

        /// <summary>
        /// Actualiza Información
        /// </summary>
        private void UpdateInfo(int idStep, int progress, string status, string message)
        {
            // idStep is a position in lstSteps, not a Paso number. Negative progress or a null
            // status or message leaves that field as it is, and an out-of-range index or a missing
            // list is caught and written to the console.
            try
            {
                if (progress >= 0)
                {
                    lstSteps[idStep].Progreso = progress;
                }
                if (status != null)
                {
                    lstSteps[idStep].Estatus = status;
                }
                if (message != null)
                {
                    lstSteps[idStep].Mensaje = message;
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine($"Error al obtener paso {ex.Message}");
            }
        }


        /// <summary>
        /// Mensajes de consola
        /// </summary>
        /// <param name="message"></param>
        private void Log(string message)
        {
            // Logging failures are written to the console and never stop the process.
            try
            {
                // Messages go to a RespaldosVersiones folder under ExecutionPath, which is created
                // on demand.
                string logPath = Path.Combine(ExecutionPath, "RespaldosVersiones");
                if (!Directory.Exists(logPath))
                {
                    Directory.CreateDirectory(logPath);
                }
                string fileName;
                // The file name holds the request id and the time to the second in 12-hour form.
                // Calls within the same second append to one file, and later calls start new
                // files.
                if (string.IsNullOrWhiteSpace(LogIdentifier))
                {
                    fileName = Path.Combine(logPath, $@"run_asyncImport_{this.idSolicitud}_{DateTime.Now.ToString("yyyy-MM-dd_hh-mm-ss")}.txt");
                }
                else
                {
                    fileName = Path.Combine(logPath, $@"run_{LogIdentifier}_{this.idSolicitud}_{DateTime.Now.ToString("yyyy-MM-dd_hh-mm-ss")}.txt");
                }

                string info = $"{DateTime.Now.ToString("yyyy-MM-dd hh:mm:ss")} Mensaje: {message}{ Environment.NewLine}";
                File.AppendAllText(fileName, info);
            }
            catch (Exception err)
            {
                Console.WriteLine($"Error al guardar log: {err.Message}");
            }
        }

        /// <summary>
        /// Obtiene la ruta completa
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        private string GetFullPath(string path)
        {
            // An empty root marks a relative path: "paquetes/a.zip" is joined onto ExecutionPath,
            // while a path that starts with a drive root is returned unchanged.
            if (string.IsNullOrWhiteSpace(Path.GetPathRoot(path)))
            {
                //ruta relativa
                return Path.Combine(ExecutionPath, path);
            }
            else
            {
                //ruta absoluta
                return path;
            }
        }

        private void ExtractProgress(object sender, Zip.ExtractProgressEventArgs e)
        {
            // Exceptions are written to the console so the extraction can go on.
            try
            {
                // Only the event raised after each extracted entry updates progress.
                if (e.EventType == Zip.ZipProgressEventType.Extracting_AfterExtractEntry)
                {
                    // The division is done in integers before conversion, so 50 of 100 entries
                    // gives 50. For the second of 3 packages that is round(50/3)=17 plus
                    // progresoActual 33, and the step shows 50.
                    double progress = (e.EntriesExtracted * 100) / e.EntriesTotal;
                    int maxSteps = 2;
                    if (!localBackup)
                    {
                        maxSteps--;
                    }
                    if (!centralBackup)
                    {
                        maxSteps--;
                    }
                    UpdateInfo(maxSteps, (int)Math.Round(progress / countAllPackage) + progresoActual, null, null);
                }
            }
            catch (Exception error)
            {
                Console.WriteLine(error.Message);
            }
        }

        private void SaveAsAttach(string path, string consecutive, int idSec, string programSec)
        {
            try
            {
                // A missing file is skipped without an error.
                if (File.Exists(path))
                {
                    FileInfo fileInfo = new FileInfo(path);
                    // The file is stored under the package id plus its original extension; the
                    // whole file is read into memory and its length is cast to int.
                    CLS_FileAttachInfo newAttachInfo = new CLS_FileAttachInfo()
                    {
                        FileName = consecutive + fileInfo.Extension,
                        FileSize = (int)fileInfo.Length,
                        FileData = File.ReadAllBytes(path),
                        ContentType = fileInfo.Extension,
                        ProgramSec = programSec,
                        IdSec = idSec
                    };

                    new CLS_FileAttach().Save(newAttachInfo);
                }
            }
            catch (Exception error)
            {
                // Any failure is rethrown with a prefix, which stops Extraction.
                throw new Exception($"Error al guardar anexo: {error.Message}");
            }
        }

        /// <summary>
        /// Respalda paquete zip en servidor central
        /// </summary>
        /// <param name="download">Objeto de descarga</param>
        /// <returns></returns>
        private string SavePackageBackOnCentralServer(CLS_DescargaInfo download)
        {
            // Returns an empty string on success and the error text otherwise. It never throws,
            // which lets Extraction retry.
            CLS_RequestService requestService;
            XDocument response;
            string ErrorMessage;
            try
            {
                // Inicializando la clase de servicio
                requestService = new CLS_RequestService();

                // Agregando parametros del documento XML
                Dictionary<string, string> documentAttributes = new Dictionary<string, string>();
                documentAttributes.Add("identificador", download.IdPaquete);

                // Obtener bytes del archivo (paquete)
                byte[] bytePackage = CLS_FileAccess.GetFileAsByteArray(download.RutaZip);

                // Creacion del XML a enviar al método
                XDocument requestXml = requestService.CreateXML_Call("SavePackage", documentAttributes);

                // Llamada a método
                response = requestService.SavePackageBackSAT(requestXml, bytePackage);

                // Respuesta del metodo
                string intResponse = requestService.GetValueAttrib(response,
                    new string[4] { "Response", "Datos", "Respuesta", "CveRespuesta" });  // parametro CveRespuesta

                string strResponse = requestService.GetValueAttrib(response,
                    new string[4] { "Response", "Datos", "Respuesta", "Respuesta" });      // parametro Respuesta

                string strError = requestService.GetValueAttrib(response,
                    new string[4] { "Response", "Datos", "Respuesta", "Error" });          // parametro Error

                // A non-empty Error attribute takes precedence over the response code.
                if (!string.IsNullOrEmpty(strError))
                {
                    throw new Exception(strError);
                }

                // A missing code converts to 0 and counts as a failure with the Respuesta text. A
                // non-numeric code throws FormatException, and that message is returned.
                if (Convert.ToInt32(intResponse) <= 0)
                {
                    throw new Exception(strResponse);
                }

                ErrorMessage = string.Empty;
            }
            catch (Exception ex)
            {
                ErrorMessage = ex.Message;
            }

            return ErrorMessage;
        }
        #endregion

        #region Clases auxiliares
        /// <summary>
        /// Progress record for one step: Paso and Descripcion identify it, and UpdateInfo
        /// overwrites Progreso, Estatus and Mensaje.
        /// </summary>
        public class StepProcess
        {
            private int paso;
            private Step descripcion;
            private int progreso;
            private string estatus;
            private string mensaje;

            public StepProcess()
            {

            }

            public int Paso { get => paso; set => paso = value; }
            public Step Descripcion { get => descripcion; set => descripcion = value; }
            public int Progreso { get => progreso; set => progreso = value; }
            public string Estatus { get => estatus; set => estatus = value; }
            public string Mensaje { get => mensaje; set => mensaje = value; }
        }
        #endregion
    }
}

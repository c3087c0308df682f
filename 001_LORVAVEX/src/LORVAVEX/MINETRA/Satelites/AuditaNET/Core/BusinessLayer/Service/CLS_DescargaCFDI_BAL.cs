/*
 * Runs the download stage for one stored request. StartProcess checks the request id, the company
 * record with its RFC and the general config, resolves the zip folder to an absolute path, loads
 * the request and calls DownloadCFDI. DownloadCFDI hands the request to DownloadFilesFromSAT. That
 * method fetches each package listed in the request's verification record, one at a time, through
 * CLS_SATWSProcess, saves each download locally and on the server, and reports progress into a
 * one-step list. Every status change goes through ChangeStatusRequest, which saves the request,
 * drops its priority entry when it leaves a waiting state, and reloads mSolInfo. Each stage writes
 * a line to an hourly log file under ExecutionPath.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Security.Cryptography.X509Certificates;
using System.Xml.Linq;
using System.Xml.Serialization;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Keeps per-run state in instance fields: the request id, the loaded request, the config and
    /// the step list. StartProcess fills these fields before any private method reads them, so one
    /// instance serves one request at a time.
    /// </summary>
    public class CLS_DescargaCFDI_BAL
    {

        #region CONSTRUCTORS
        public CLS_DescargaCFDI_BAL()
        {
        }
        #endregion

        #region MAIN_VARIABLES
        /// <summary>
        /// Used to load the request, save its status and remove its priority entry.
        /// </summary>
        private CLS_Solicitud_BAL solBAL = new CLS_Solicitud_BAL();
        private CLS_GeneralConfig_BAL configBAL = new CLS_GeneralConfig_BAL();

        /// <summary>
        /// Last loaded copy of the request. LoadSolicitudInfo replaces it after each status change.
        /// </summary>
        private CLS_SolicitudInfo mSolInfo;
        /// <summary>
        /// Holds a single step, so index 0 is the only index UpdateStepInfo can write.
        /// </summary>
        private List<StepProcess> mStepsList;
        private CLS_GeneralConfig_Info configInfo;
        /// <summary>
        /// Set at the start of StartProcess and used in log file names. It is still 0 for any log
        /// line written before StartProcess sets it.
        /// </summary>
        int solicitudId;
        CLS_CompaniaInfo CompaniaInfo;

        /// <summary>
        /// Picks Recuperada or Descargada when the stage closes. DownloadFilesFromSAT resets it to
        /// false on every run.
        /// </summary>
        private bool mRestoreProcess;
        private bool mDownloadFinishedSuccessful;

        /// <summary>
        /// Starts as the application base directory. It is the root for the logs folder and for a
        /// relative zip path.
        /// </summary>
        private string mLogRuteDecargaCFDI = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// When set, it is added to the log file name, so runs that share a request id can write to
        /// separate files.
        /// </summary>
        private string mLogIdentifier;

        #endregion

        #region PUBLIC_VARIABLES
        /// <summary>
        /// Must be set before StartProcess for a relative DownloadZipPath to resolve against it.
        /// </summary>
        public string ExecutionPath
        {
            get { return mLogRuteDecargaCFDI; }
            set { mLogRuteDecargaCFDI = value; }
        }
        public string LogIdentifier
        {
            get { return mLogIdentifier; }
            set { mLogIdentifier = value; }
        }
        #endregion PUBLIC_VARIABLES

        #region PUBLIC/PRIVATE FUNCTIONS
        /// <summary>
        /// Validates in a fixed order and stops at the first failure: request id, company record,
        /// company RFC, zip path. Only then does it load the request, build the steps and download.
        /// Any exception is logged and rethrown to the caller.
        /// </summary>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                solicitudId = SolicitudId;
                // Logged before validation, so a rejected id still leaves a line in a log file
                // named after it.
                WriteServiceLog("initialize_download_cfdi_process");

                // A zero or negative id is rejected before any database lookup.
                if (solicitudId <= 0)
                {
                    throw new Exception("invalid_solicitud");
                }

                WriteServiceLog("getting_company_info");
                //Obtenemos la configuración actual de la empresa
                CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                CompaniaInfo = companiaBAL.GetCompaniaInfo();

                if (CompaniaInfo == null)
                {
                    throw new Exception("company_info_not_obtained");
                }
                if (string.IsNullOrEmpty(CompaniaInfo.Rfc))
                {
                    throw new Exception("company_rfc_not_found");
                }

                WriteServiceLog("getting_audita_service_config");
                //Obtenemos la configuración general de Audita
                configInfo = configBAL.GetGeneralConfigInfo();

                WriteServiceLog("validating_download_zip_path");
                // An empty path stops the run before any folder is created.
                if (string.IsNullOrEmpty(configInfo.DownloadZipPath))
                {
                    throw new Exception("download_zip_storage_empty");
                }

                // For example, "zips" with ExecutionPath "C:\App\" becomes "C:\App\zips". A rooted
                // path is kept as it is.
                configInfo.DownloadZipPath = ConvertToAbsoluteFolderPath(configInfo.DownloadZipPath);

                WriteServiceLog("finished_validating_download_zip_path");
                //Obtenemos la solicitud
                LoadSolicitudInfo();

                //Creamos los pasos del proceso de descarga
                CreateProcessSteps();

                // Relies on mSolInfo and configInfo having been loaded just above.
                DownloadCFDI();
                WriteServiceLog("download_cfdi_process_finished");
            }
            catch (Exception ex)
            {
                // The exception text is appended directly after the label, with no separator.
                WriteServiceLog("error_msg" + ex.Message);
                //Lanzamos la excepcion para que sea interceptada en el servicio Windows
                throw ex;
            }
            finally
            {
                // Runs on both success and failure, so every run's log ends with this line.
                WriteServiceLog("download_cfdi_process_terminated");
            }
        }

        /// <summary>
        /// Downloads the packages and closes the stage as Recuperada or Descargada. On an
        /// exception, it maps the current in-progress status to its failed counterpart, saves that
        /// status and returns normally. Because the exception is not rethrown, StartProcess still
        /// logs the finished line after a failed download.
        /// </summary>
        private void DownloadCFDI()
        {
            mDownloadFinishedSuccessful = true;
            // Null when the lookup found nothing, or when solicitudId was not positive and no load
            // happened.
            if (mSolInfo == null || mSolInfo.Id <= 0)
            {
                throw new Exception("invalid_request_object");
            }

            // Later calls receive this variable by ref, not the field, because LoadSolicitudInfo
            // replaces the field on every status change during the run.
            CLS_SolicitudInfo currSol = mSolInfo;    //Mantenemos la informacion de la solicitud de forma local

            try
            {
                #region "DESCARGA DE ARCHIVOS"

                WriteServiceLog("stage_download_start");
                // Rebuilds the step list so progress restarts at 0 for this run.
                CreateProcessSteps();

                List<string> archivosDescargados = DownloadFilesFromSAT(ref currSol);

                #endregion

                #region "CIERRE DE ETAPA"

                // mRestoreProcess was reset to false inside DownloadFilesFromSAT just before this
                // check.
                if (mRestoreProcess)
                    ChangeStatusRequest(ref currSol, CLS_SolicitudInfo.Estatus.Recuperada);
                else
                    ChangeStatusRequest(ref currSol, CLS_SolicitudInfo.Estatus.Descargada);
                // Reloads so that mSolInfo reflects the saved final status.
                LoadSolicitudInfo();
                mDownloadFinishedSuccessful = false;
                #endregion
            }
            catch (Exception ex)
            {
                WriteServiceLog("error_label" + ex.Message);

                //Revisamos si ya se finalizaron todos los pasos, 
                //en caso contrario cancelamos el proceso, 
                //anexamos información de la exepción y terminamos el proceso
                switch (currSol.EstatusAuditaNET)
                {
                    case CLS_SolicitudInfo.Estatus.Descargando:
                        {
                            currSol.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.DescargaFallida;
                            // Only a download failure writes the exception text into the step, at
                            // index 0.
                            UpdateStepInfo(0, 0, "failed", ex.Message);
                            break;
                        }
                    case CLS_SolicitudInfo.Estatus.Extrayendo:
                        {
                            currSol.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ExtraccionFallida;
                            break;
                        }
                    case CLS_SolicitudInfo.Estatus.Importando:
                        {
                            currSol.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ImportacionFallida;
                            break;
                        }
                    case CLS_SolicitudInfo.Estatus.Recuperando:
                        {
                            currSol.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.RecuperacionFallida;
                            break;
                        }
                }
                if (currSol.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.DescargaFallida)
                {
                    // Asks the SAT web service about the request, which may change its status.
                    // Only Vencida is kept; any other result is set back to DescargaFallida.
                    CLS_SATWSProcess.VerifyRequestWSSAT(ref currSol);
                    if (currSol.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Vencida)
                    {
                        currSol.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.DescargaFallida;
                    }

                    // This case applies only when the exception text contains this message. It is
                    // the one case where a failed download can return to Aceptada.
                    if (ex.Message.Contains("No se encontraron datos en el paquete informado"))
                    {
                        // The request's header row is looked up in tblHeaderTPP, with the
                        // IdSolicitud value written directly into the filter text.
                        var tppTable = new CLS_BookDataset("tblHeaderTPP", $"IdSolicitudTemporalPeso={ currSol.IdSolicitud }");

                        if (tppTable != null && tppTable.HeaderTable != null && tppTable.HeaderTable.Rows.Count > 0)
                        {
                            var fechaGeneracion = Convert.ToDateTime(tppTable.HeaderTable.Rows[0]["TPP_GENERACION"]);
                            // 60 * 60 * 72 = 259200 seconds, so this is 72 hours after
                            // TPP_GENERACION.
                            var fechaGeneracionMasTresHoras = fechaGeneracion.AddSeconds(60 * 60 * 72);
                            // Compared with the current time cut to whole seconds. For example, a
                            // row generated at 10:00 keeps the request Aceptada until 10:00 three
                            // days later, and after that it stays DescargaFallida.
                            if (fechaGeneracionMasTresHoras >= new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second))
                            {
                                currSol.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Aceptada;
                            }
                        }
                    }
                }

                // The status was already set on currSol above, so ChangeStatusRequest checks for a
                // waiting state against this new value.
                ChangeStatusRequest(ref currSol, currSol.EstatusAuditaNET);

                mDownloadFinishedSuccessful = false;
            }
        }
        /// <summary>
        /// Does nothing when solicitudId is not positive, so mSolInfo keeps its previous value.
        /// Reads through the global book connection string.
        /// </summary>
        private void LoadSolicitudInfo()
        {
            if (solicitudId > 0)
            {
                mSolInfo = solBAL.GetEntityObject(solicitudId, LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
        }

        #endregion PUBLIC/PRIVATE FUNCTIONS

        #region PRIVATE_SUB-ROUTINES
        #region CREATE/UPDATE_PROCESS_STEPS
        /// <summary>
        /// Replaces the whole list with one waiting step whose Paso is 1 (Step.Descargando) and
        /// whose progress is 0.
        /// </summary>
        private void CreateProcessSteps()
        {
            List<StepProcess> tmpNewSteps = new List<StepProcess>
            {
                new StepProcess
                {
                    Paso = (int) Step.Descargando,
                    Descripcion = Step.Descargando,
                    Progreso = 0,
                    Estatus = "waiting_to_start",
                    Mensaje = String.Empty
                }
            };
            mStepsList = tmpNewSteps;
        }
        #endregion CREATE/UPDATE_PROCESS_STEPS

        #region CHANGE_STATUS_SOLICITUD
        /// <summary>
        /// The parameter shadows the mSolInfo field. Steps run in order: note whether the old
        /// status was a waiting state, set the new status, save, remove the priority entry if
        /// needed, then reload the field.
        /// </summary>
        private void ChangeStatusRequest(ref CLS_SolicitudInfo mSolInfo, CLS_SolicitudInfo.Estatus newEstatus)
        {
            // Must be read before the assignment below overwrites the old status.
            bool processInWaitingList = mSolInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaDescarga ||
                                        mSolInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaRecuperacion;

            mSolInfo.EstatusAuditaNET = newEstatus;

            solBAL.Save(mSolInfo);

            if (processInWaitingList)
            {
                // The priority entry is removed only after the save succeeds, because an exception
                // from Save skips this line.
                solBAL.RemovePriority(mSolInfo.Id);
            }

            // This sets the field, not the ref parameter, so the caller's variable keeps the
            // object that was saved.
            LoadSolicitudInfo();
        }
        #endregion CHANGE_STATUS_SOLICITUD

        #region PROGRESS

        /// <summary>
        /// A negative progress, or a null state or message, leaves that field unchanged. For
        /// example, (0, -1, null, "x") changes only Mensaje. A bad index or an unset list is caught
        /// and reported only on the console.
        /// </summary>
        private void UpdateStepInfo(int index, int progress, string state, string message)
        {
            try
            {
                if (progress >= 0)
                {
                    mStepsList[index].Progreso = progress;
                }

                if (state != null)
                {
                    mStepsList[index].Estatus = state;
                }

                if (message != null)
                {
                    mStepsList[index].Mensaje = message;
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("error_prefix_ws" + ex.Message);
            }
        }
        #endregion PROGRESS

        #region LOG

        /// <summary>
        /// Appends one line, stamped with the 12-hour time and AM/PM, to a file per request per
        /// hour, creating the logs folder if needed. Any failure goes only to the console, so
        /// logging never stops the process.
        /// </summary>
        private void WriteServiceLog(string logMessage)
        {
            try
            {
                string logsPath = Path.Combine(ExecutionPath, "logs");

                //Validate that logs path is created
                if (!Directory.Exists(logsPath))
                {
                    Directory.CreateDirectory(logsPath);
                }

                //Set Logs Ruta and filename
                string LogFile;
                if (string.IsNullOrWhiteSpace(LogIdentifier))
                {
                    // For example, request 57 at 14:xx writes to
                    // AuditaNet_dwnld_req_57_yyyyMMdd_14.log. With an identifier, the identifier
                    // goes before the id.
                    LogFile = Path.Combine(logsPath, $"AuditaNet_dwnld_req_{solicitudId}_{DateTime.Now.ToString("yyyyMMdd_HH")}.log");
                }
                else
                {
                    LogFile = Path.Combine(logsPath, $"AuditaNet_dwnld_req_{LogIdentifier}_{solicitudId}_{DateTime.Now.ToString("yyyyMMdd_HH")}.log");
                }

                //Insert new line in Logs file
                string newLine = $"{DateTime.Now.ToString("hh:mm tt")}: {logMessage}{Environment.NewLine}";

                File.AppendAllText(LogFile, newLine);

            }
            catch (Exception ex)
            {
                Console.WriteLine("error_wrapping_log_ws" + ex.Message);
            }
        }
        #endregion LOG

        #region UTILITIES

        /// <summary>
        /// GetPathRoot returns an empty string for a relative path such as "zips\out", which is
        /// then combined with ExecutionPath. A path with a drive or a leading backslash has a root
        /// and is returned as given.
        /// </summary>
        private string ConvertToAbsoluteFolderPath(string pathToConvert)
        {
            string rootPath = System.IO.Path.GetPathRoot(pathToConvert);

            if (String.IsNullOrWhiteSpace(rootPath))
            {
                //The downloadPath is Relative, put process path in front of path
                return System.IO.Path.Combine(ExecutionPath, pathToConvert);
            }
            return pathToConvert;
        }

        #endregion UTILITIES

        #endregion PRIVATE SUB-ROUTINES

        #region DEPENDENCIES_METHODS

        /// <summary>
        /// Returns the local zip path of each downloaded package. When the current status may not
        /// move to Descargando, nothing is downloaded and an empty list is returned.
        /// </summary>
        private List<string> DownloadFilesFromSAT(ref CLS_SolicitudInfo solInfo)
        {
            mRestoreProcess = false;
            List<string> result = new List<string>();
            string idLimitAlert = string.Empty;
            string downloadFolderPath = configInfo.DownloadZipPath;
            string auditaSinglePackageFolder;

            // A folder named after IdSolicitud is created under the zip path. Downloads receive
            // the parent downloadFolderPath, and this folder appears only as the final step
            // message.
            auditaSinglePackageFolder = Path.Combine(downloadFolderPath, solInfo.IdSolicitud); //MULTIPLES_SINGLE_PACKAGE

            if (!Directory.Exists(auditaSinglePackageFolder))
            {
                Directory.CreateDirectory(auditaSinglePackageFolder);
            }

            #region "DESCARGA_ARCHIVOS"

            int index = 0;

            if (IsValidStepChangeStatus(solInfo.EstatusAuditaNET, CLS_SolicitudInfo.Estatus.Descargando))
            {
                UpdateStepInfo(index, 0, "prefix_stage", "stage_download_start");
                
                // Saved before any download starts, so a failure from here on is mapped to
                // DescargaFallida in DownloadCFDI.
                ChangeStatusRequest(ref solInfo, CLS_SolicitudInfo.Estatus.Descargando);

                List<CLS_DescargaInfo> descargasList = new List<CLS_DescargaInfo>();

                CLS_Verificacion_BAL verifBAL = new CLS_Verificacion_BAL();

                CLS_VerificacionInfo verifRequest;

                //Filtrar información por IdSolicitud
                verifRequest = verifBAL.GetEntityObjectByFilter(string.Format("{0} = '{1}'", LORVAVEX.MINETRA.Satelites.AuditaNET.Core.ReferenceData.ENUM_Constantes.COL_NAME_IDSOLICITUD, (solInfo.IdSolicitud ?? string.Empty).Replace("'", "''")));

                if (verifRequest == null)
                {
                    throw new Exception("solicitud_without_verification");
                }

                // A null package list and an empty one raise the same message.
                if (verifRequest.Paquetes == null)
                {
                    throw new Exception("solicitud_verification_without_packages");
                }
                if (verifRequest.Paquetes.Count == 0)
                {
                    throw new Exception("solicitud_verification_without_packages");
                }

                CLS_Descarga_BAL descBAL = new CLS_Descarga_BAL();
                int downloadedItems = 0;

                foreach (var paquete in verifRequest.Paquetes)
                {
                    // idLimitAlert is passed by ref. When it comes back non-empty, the loop stops
                    // with its text as the exception message, and packages saved earlier stay
                    // saved.
                    CLS_DescargaInfo dcgInfo = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref solInfo, downloadFolderPath, ref idLimitAlert, paquete);//MULTIPLES_ONE

                    if (!string.IsNullOrEmpty(idLimitAlert))
                    {
                        throw new Exception(idLimitAlert);
                    }

                    descargasList.Add(dcgInfo);
                    WriteServiceLog("download_successful" + dcgInfo.RutaZip);

                    result.Add(dcgInfo.RutaZip);

                    // Saved locally first. Server registration returns -1 on any failure instead
                    // of throwing, so the loop goes on.
                    descBAL.Save(dcgInfo);
                    SaveCFDAsXmlDownload(dcgInfo, solInfo);

                    downloadedItems++;
                    // Integer division over a count checked above to be non-zero. With 3 packages,
                    // progress goes 33, 66, 100.
                    int progress = (downloadedItems * 100 / verifRequest.Paquetes.Count);
                    UpdateStepInfo(index, progress, "prefix_stage", "stage_download_start");
                }
                // Stores the package folder path as the step message.
                UpdateStepInfo(index, 100, "finished", auditaSinglePackageFolder);
            }

            #endregion

            return result;
        }
        
        /// <summary>
        /// Valida el estatus actual de un paso contra el siguiente estatus, para validar que el cambio de estatus sea valido
        /// </summary>
        private bool IsValidStepChangeStatus(CLS_SolicitudInfo.Estatus currentStatus, CLS_SolicitudInfo.Estatus nextStatus)
        {
            // Only the four failed statuses restrict the move, each to its own retry status. Every
            // other current status allows any next status. For example, DescargaFallida to
            // Descargando is allowed, and ExtraccionFallida to Descargando is not.
            bool result = true;
            switch (currentStatus)
            {
                case CLS_SolicitudInfo.Estatus.DescargaFallida:
                    {
                        result = (nextStatus == CLS_SolicitudInfo.Estatus.Descargando);
                        break;
                    }
                case CLS_SolicitudInfo.Estatus.ExtraccionFallida:
                    {
                        result = (nextStatus == CLS_SolicitudInfo.Estatus.Extrayendo);
                        break;
                    }
                case CLS_SolicitudInfo.Estatus.ImportacionFallida:
                    {
                        result = (nextStatus == CLS_SolicitudInfo.Estatus.Importando);
                        break;
                    }
                case CLS_SolicitudInfo.Estatus.RecuperacionFallida:
                    {
                        result = (nextStatus == CLS_SolicitudInfo.Estatus.Recuperando);
                        break;
                    }
            }
            return result;
        }

        /// <summary>
        /// Registra la descarga en el servidor y devuelve su identificador, o -1 si no se pudo registrar
        /// </summary>
        private int SaveCFDAsXmlDownload(CLS_DescargaInfo dcgInfo, CLS_SolicitudInfo solInfo)
        {
            // First gets the server-side id for the request and sends it as IdSolicitud, along
            // with the package id, zip name and zip path.
            int result;
            try
            {
                CLS_RequestService requestService = new CLS_RequestService();
                Dictionary<string, string> parameters = new Dictionary<string, string>();
                result = requestService.GetRequestIdOnServer(solInfo);
                parameters.Add("IdSolicitud", result.ToString());
                parameters.Add("IdPaquete", dcgInfo.IdPaquete);
                parameters.Add("NombreZip", dcgInfo.NombreZip);
                parameters.Add("RutaZip", dcgInfo.RutaZip);

                XDocument requestXml = requestService.CreateXML_Call("SaveDownloadSAT", parameters);
                XDocument responseXml = requestService.SaveDownloadSAT(requestXml);

                string idDescarga = requestService.GetValueAttrib(responseXml, new string[] { "Response", "Body", "Result", "Id" });
                requestService.GetValueAttrib(responseXml, new string[] { "Response", "Body", "Result", "Message" });
                string errorMessage = requestService.GetValueAttrib(responseXml, new string[] { "Response", "Body", "Result", "Error" });
                // A non-empty Error is thrown and then caught just below, so it also ends in -1.
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    throw new Exception(errorMessage);
                }

                // Convert.ToInt32 turns a null Id into 0 but throws on non-numeric text, and that
                // case becomes -1.
                result = Convert.ToInt32(idDescarga);
            }
            catch (Exception)
            {
                result = -1;
            }
            return result;
        }

        #endregion

        #region STEP_PROCESS

        /// <summary>
        /// Define la estructura de un paso, pudiendo ser Descarga, Extraer o Importar
        /// </summary>
        public class StepProcess
        {
            int mPaso;
            Step mDescripcion;
            int mProgreso;
            string mEstatus;
            string mMensaje;

            public StepProcess()
            {
            }
            /// <summary>
            /// Identificador del paso
            /// </summary>
            public int Paso
            {
                get
                {
                    return mPaso;
                }
                set
                {
                    mPaso = value;
                }
            }
            /// <summary>
            /// Identifica el paso del proceso actual
            /// </summary>
            public Step Descripcion
            {
                get
                {
                    return mDescripcion;
                }
                set
                {
                    mDescripcion = value;
                }
            }
            /// <summary>
            /// Representa el porcentaje de avance del paso
            /// </summary>
            public int Progreso
            {
                get
                {
                    return mProgreso;
                }
                set
                {
                    mProgreso = value;
                }
            }
            /// <summary>
            /// Representa el estatus actual del paso
            /// </summary>
            public string Estatus
            {
                get
                {
                    return mEstatus;
                }
                set
                {
                    mEstatus = value;
                }
            }
            /// <summary>
            /// Mensaje interno del paso
            /// </summary>
            public string Mensaje
            {
                get
                {
                    return mMensaje;
                }
                set
                {
                    mMensaje = value;
                }
            }
        }

        /// <summary>
        /// Has a single member, so the only step is numbered 1.
        /// </summary>
        public enum Step
        {
            Descargando = 1,
        }
        #endregion STEP_PROCESS
    }
}

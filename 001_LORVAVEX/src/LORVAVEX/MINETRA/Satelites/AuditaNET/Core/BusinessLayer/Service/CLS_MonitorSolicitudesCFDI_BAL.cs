using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.PROCNASA;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Timers;
using System.Xml;
using SolicitudESB = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL;
using VerificacionESB = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Verificacion_BAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesCFDI_BAL
    {
        #region "Variables"

        /// <summary>
        /// Intervalo de tiempo de monitoreo
        /// </summary>
        private Int32 _intervalo;

        // Clase de configuracion y estado del Monitor
        private MonitorSAT _monitor;

        // Indica que el proceso de monitoreo esta corriendo
        private Boolean _corriendo;

        /// <summary>
        /// Timer para actualizar el texto del contador
        /// </summary>
        private Timer _tmrContador = new Timer();

        /// <summary>
        /// Tiempo para iniciar el proceso de monitoreo
        /// </summary>
        private DateTime _inicio;

        /// <summary>
        /// Timer para iniciar el proceso de monitoreo
        /// </summary>
        private Timer _tmrMonitoreo = new Timer();

        /// <summary>
        /// Timer para iniciar el proceso de tarea de descarga
        /// </summary>
        private Timer _tmrCargaConfigMonitorFile = new Timer();

        /// <summary>
        /// Lista de procesos en estatus de verificar o descargar
        /// </summary>
        private List<CLS_SolicitudInfo> _enVerificacion;

        /// <summary>
        /// Nombre del archivo de configuracion del monitor
        /// </summary>
        private string _monitorConfigFile = Resources.MonitorConfigFileName;

        /// <summary>
        /// Selector de elementos en espera
        /// </summary>
        private Timer _tmrWaitSelector = new Timer();

        /// <summary>
        /// Sincroniza el acceso al monitor y a su archivo de configuracion
        /// </summary>
        private readonly object _monitorLock = new object();

        #endregion "Variables"

        public CLS_MonitorSolicitudesCFDI_BAL()
        {
        }

        /// <summary>
        /// Inicia el proceso de monitoreo a SAT
        /// </summary>
        public void StartMonitor()
        {
            try
            {
                Log("======================INICIANDO MONITOREO======================");

                #region "LOGIN EN NET"

                // Inicit Sesión en CHK.NET
                string[] aLogin = new string[] { CLS_Service_BAL.UserLogin, CLS_Service_BAL.UserPassword, "AuditaNET" };
                CLS_Execute oExec = new CLS_Execute();
                string msgLogin = oExec.Login(aLogin, AppDomain.CurrentDomain.BaseDirectory);
                if (!string.IsNullOrWhiteSpace(msgLogin))
                {
                    throw new Exception("Ocurrió un problema al conectarse con el sistema central CheckMaster Global, descripción: " + msgLogin);
                }

                // Verifica existencia del archivo con los proyectos registrados
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, GLOBAL.PATH_USERS)))
                {
                    throw new Exception("No existe el archivo de proyectos, comuníquese con personal de soporte de CHEQMASTER para obtenerlo.");
                }

                #endregion "LOGIN EN NET"

                // Establece el nombre absoluto del archivo de configuración
                _monitorConfigFile = DirCompletoByFileName(_monitorConfigFile);

                // Carga la configuración del Monitor del archivo
                LoadConfigMonitor();

                // Carga la lista de procesos en estatus de Validar Autenticación y Solicitud
                LoadProcesosVerificacion();

                // Configura los eventos de los timers
                _tmrContador.Elapsed += new ElapsedEventHandler(tmrContador_Elapsed);
                _tmrContador.Interval = 1000;
                _tmrWaitSelector.Elapsed += new ElapsedEventHandler(tmrWaitSelector_Elapsed);
                _tmrWaitSelector.Interval = 5000;
                _tmrMonitoreo.Elapsed += new ElapsedEventHandler(tmrMonitoreo_Elapsed);

                // Inicia timers y control de configuración
                StartTimers();
            }
            catch (Exception ex)
            {
                Log("Ocurrió un error al iniciar el monitoreo: " + ex.Message);
            }
        }

        /// <summary>
        /// Detiene el proceso de monitoreo a SAT
        /// </summary>
        public void StopMonitor()
        {
            try
            {
                Log("======================DETENIENDO MONITOREO======================");
                StopTimers();
            }
            catch (Exception ex)
            {
                Log("Ocurrió un error al detener el monitoreo: " + ex.Message);
            }
        }

        /// <summary>
        /// Inicia los eventos del monitoreo
        /// </summary>
        private void StartTimers()
        {
            // Marca la bandera de timers en ejecución
            _corriendo = true;

            _tmrMonitoreo.Interval = 100;
            _tmrMonitoreo.Start();

            _tmrWaitSelector.Start();
        }

        /// <summary>
        /// Detiene los eventos del monitoreo
        /// </summary>
        private void StopTimers()
        {
            _tmrContador.Stop();

            // Marca la bandera de timers en reposo
            _corriendo = false;

            _tmrMonitoreo.Stop();

            _tmrWaitSelector.Stop();
        }

        /// <summary>
        /// Ajusta el intervalo de monitoreo e inicia el proceso de monitoreo de solicitudes
        /// </summary>
        private void tmrMonitoreo_Elapsed(object sender, EventArgs e)
        {
            try
            {
                _intervalo = Math.Max(1, _monitor.Configuracion.Frecuencia) * 60;

                // Reinicia el timer al valor que haya registrado el usuario
                if ((_tmrMonitoreo.Interval == 100 && _intervalo > 0) ||
                    (_tmrMonitoreo.Interval != (_intervalo * 1000)))
                {
                    _tmrMonitoreo.Interval = _intervalo * 1000;
                }

                // Inicia el proceso de monitoreo
                BeginMonitorSolicitudes();
            }
            catch (Exception ex)
            {
                Log("Ocurrió un error al ejecutar el proceso de monitoreo: " + ex.Message);
            }
        }

        /// <summary>
        /// Actualiza la cuenta regresiva de la próxima ejecución
        /// </summary>
        private void tmrContador_Elapsed(object sender, EventArgs e)
        {
            if (_intervalo > 0)
            {
                TimeSpan ts = _inicio - DateTime.Now;
                string sECTimer = string.Format("{0}:{1}:{2}",
                            string.Format("{0:00}", ts.Hours),
                            string.Format("{0:00}", ts.Minutes),
                            string.Format("{0:00}", ts.Seconds));
            }
        }

        /// <summary>
        /// Atiende las colas de descarga e importación, lanzando los procesos conforme a los límites configurados
        /// </summary>
        private void tmrWaitSelector_Elapsed(object sender, EventArgs e)
        {
            lock (_monitorLock)
            try
            {
                // Detiene el selector mientras se procesan las colas
                _tmrWaitSelector.Stop();

                // Recarga el archivo de monitoreo
                _monitor = MonitorSAT.LoadFromFile(_monitorConfigFile);

                // Revisa las solicitudes que se están descargando
                List<MonitorSATDescargando> lDescargando = new List<MonitorSATDescargando>();
                foreach (MonitorSATDescargando item in _monitor.Descargando)
                {
                    try
                    {
                        CLS_Project oProj = new CLS_Project();
                        CLS_ProjectInfo oProject = GetProjectFromSys(item.IdProyecto);
                        string connectionString = oProj.GetConnectionStringsObject(oProject).SystemConnectionString;
                        OpenProject(item.IdProyecto);

                        CLS_SolicitudInfo oSolicitud = new CLS_Solicitud_BAL().GetEntityObject(item.NumDocSolicitud, connectionString);
                        if (oSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Descargando ||
                            oSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Terminada)
                        {
                            // Continúa en descarga
                            lDescargando.Add(item);
                        }
                        else if (oSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Descargada)
                        {
                            if (_monitor.EnEsperaImportacion == null) // Inicializa la lista
                            { _monitor.EnEsperaImportacion = new List<MonitorSATEnEsperaDeImportacion>(); }

                            // Pasa la solicitud a la cola de espera de importación
                            _monitor.EnEsperaImportacion.Add(new MonitorSATEnEsperaDeImportacion
                            {
                                NumDocSolicitud = oSolicitud.Id,
                                IdSolicitudSAT = oSolicitud.IdSolicitud,
                                IdProyecto = item.IdProyecto,
                                Prioridad = _monitor.EnEsperaImportacion.Count + 1
                            });
                        }
                    }
                    catch (Exception ex)
                    {
                        Log(string.Format("Proyecto: {0} Solicitud: {1} error al revisar la descarga: {2}", item.IdProyecto, item.IdSolicitudSAT, ex.Message));
                    }
                }

                // Lanza las descargas en espera mientras haya lugar disponible
                List<MonitorSATEnEsperaDeDescarga> lEnEsperaDescarga = new List<MonitorSATEnEsperaDeDescarga>();
                _monitor.EnEsperaDescarga.Sort((a, b) => a.Prioridad.CompareTo(b.Prioridad));
                foreach (MonitorSATEnEsperaDeDescarga item in _monitor.EnEsperaDescarga)
                {
                    try
                    {
                        if (_monitor.Configuracion.DescargasSimultaneas == 0 ||
                            _monitor.Configuracion.DescargasSimultaneas > lDescargando.Count)
                        {
                            LaunchDownload(new CLS_SolicitudInfo { Id = item.NumDocSolicitud, ProjectId = item.IdProyecto });
                            lDescargando.Add(new MonitorSATDescargando
                            {
                                NumDocSolicitud = item.NumDocSolicitud,
                                IdSolicitudSAT = item.IdSolicitudSAT,
                                IdProyecto = item.IdProyecto
                            });
                        }
                        else
                        {
                            // Permanece en espera con su nuevo lugar en la cola
                            item.Prioridad = lEnEsperaDescarga.Count + 1;
                            lEnEsperaDescarga.Add(item);
                        }
                    }
                    catch (Exception ex)
                    {
                        Log(string.Format("Proyecto: {0} Solicitud: {1} error al lanzar la descarga: {2}", item.IdProyecto, item.IdSolicitudSAT, ex.Message));
                    }
                }

                // Revisa las solicitudes que se están importando
                List<MonitorSATImportando> lImportando = new List<MonitorSATImportando>();
                foreach (MonitorSATImportando item in _monitor.Importando)
                {
                    try
                    {
                        CLS_Project oProj = new CLS_Project();
                        CLS_ProjectInfo oProject = GetProjectFromSys(item.IdProyecto);
                        string connectionString = oProj.GetConnectionStringsObject(oProject).SystemConnectionString;
                        OpenProject(item.IdProyecto);

                        CLS_SolicitudInfo oSolicitud = new CLS_Solicitud_BAL().GetEntityObject(item.NumDocSolicitud, connectionString);
                        if (oSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Extrayendo ||
                            oSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Importando ||
                            oSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Descargada)
                        {
                            // Continúa en importación
                            lImportando.Add(item);
                        }
                    }
                    catch (Exception ex)
                    {
                        Log(string.Format("Proyecto: {0} Solicitud: {1} error en la importación: {2}", item.IdProyecto, item.IdSolicitudSAT, ex.Message));
                    }
                }

                // Lanza las importaciones en espera respetando el límite general y el límite por empresa
                List<MonitorSATEnEsperaDeImportacion> lEnEsperaImportacion = new List<MonitorSATEnEsperaDeImportacion>();
                _monitor.EnEsperaImportacion.Sort((a, b) => a.Prioridad.CompareTo(b.Prioridad));
                foreach (MonitorSATEnEsperaDeImportacion item in _monitor.EnEsperaImportacion)
                {
                    try
                    {
                        if ((_monitor.Configuracion.ImportacionesSimultaneas == 0 ||
                             _monitor.Configuracion.ImportacionesSimultaneas > lImportando.Count) &&
                            (_monitor.Configuracion.ImportacionesPorEmpresa == 0 ||
                             _monitor.Configuracion.ImportacionesPorEmpresa > lImportando.FindAll(importando => importando.IdProyecto == item.IdProyecto).Count))
                        {
                            LaunchImport(new CLS_SolicitudInfo { Id = item.NumDocSolicitud, ProjectId = item.IdProyecto });
                            lImportando.Add(new MonitorSATImportando
                            {
                                NumDocSolicitud = item.NumDocSolicitud,
                                IdSolicitudSAT = item.IdSolicitudSAT,
                                IdProyecto = item.IdProyecto
                            });
                        }
                        else
                        {
                            // Permanece en espera con su nuevo lugar en la cola
                            item.Prioridad = lEnEsperaImportacion.Count + 1;
                            lEnEsperaImportacion.Add(item);
                        }
                    }
                    catch (Exception ex)
                    {
                        Log(string.Format("Proyecto: {0} Solicitud: {1} error en la importación: {2}", item.IdProyecto, item.IdSolicitudSAT, ex.Message));
                    }
                }

                // Guarda el nuevo estado de las colas
                _monitor.EnEsperaDescarga = lEnEsperaDescarga;
                _monitor.Descargando = lDescargando;
                _monitor.EnEsperaImportacion = lEnEsperaImportacion;
                _monitor.Importando = lImportando;
                _monitor.SaveToFile(_monitorConfigFile);
                _monitor = MonitorSAT.LoadFromFile(_monitorConfigFile);

                // Reanuda el selector
                _tmrWaitSelector.Start();
            }
            catch (Exception ex)
            {
                Log("Ocurrió un error al procesar las colas de espera: " + ex.Message);
            }
        }

        /// <summary>
        /// Carga la configuración del Monitor
        /// </summary>
        private void LoadConfigMonitor()
        {
            // Verificación de la existencia del archivo
            if (!File.Exists(_monitorConfigFile))
            {
                _monitor = new MonitorSAT();
                _monitor.SaveToFile(_monitorConfigFile);
            }

            // Carga la configuración del archivo del monitor
            _monitor = MonitorSAT.LoadFromFile(_monitorConfigFile);

            // Ajusta la configuración del tiempo de monitoreo
            _intervalo = Math.Max(1, _monitor.Configuracion.Frecuencia) * 60;

            // Depura los archivos de log
            DepurarArchivosLog();
        }

        /// <summary>
        /// Carga la lista de procesos pendientes de verficar autenticación, verificar solicitud o descargar archivos
        /// </summary>
        private void LoadProcesosVerificacion()
        {
            // Define los estatus de las solicitudes que se tomarán en cuenta
            int[] aEstatus = new int[] { (int)CLS_SolicitudInfo.Estatus.Nueva,
                                         (int)CLS_SolicitudInfo.Estatus.EnProceso,
                                         (int)CLS_SolicitudInfo.Estatus.Aceptada,
                                         (int)CLS_SolicitudInfo.Estatus.Descargando };

            // Busca las solicitudes en cada uno de los proyectos configurados para monitoreo
            List<CLS_SolicitudInfo> lbSolicitudes = new List<CLS_SolicitudInfo>();

            foreach (var item in _monitor.Proyectos)
            {
                try
                {
                    // Carga la información del proyecto en clase abstracta global
                    OpenProject(item.IdProyecto);

                    // Obtiene las solicitudes
                    List<CLS_SolicitudInfo> loESBs = new CLS_Solicitud_BAL().GetEntityObjectByEstatus(aEstatus);
                    foreach (var loESBItem in loESBs)
                    {
                        loESBItem.ProjectId = item.IdProyecto;
                        lbSolicitudes.Add(loESBItem);
                    }
                }
                catch (Exception ex)
                {
                    Log(string.Format("Proyecto: {0} RFC: {1} descripción: {2}", item.IdProyecto, item.RFCEmpresa, ex.Message));
                }
            }

            // Verifica si la existen proyectos
            if (_monitor.Proyectos.Count <= 0)
            {
                Log("No existen proyectos para realizar el proceso de monitoreo.");
            }

            // Asigna lista de solicitudes devueltas a variable en clase
            _enVerificacion = lbSolicitudes;
        }

        /// <summary>
        /// Carga la configuración de proyectos de la empresa selecccionada
        /// </summary>
        /// <param name="ProjectId"></param>
        private void OpenProject(int ProjectId)
        {
            if (ProjectId <= 0)
            {
                throw new Exception("No hay una empresa seleccionada.");
            }

            CLS_Project oProj = new CLS_Project();
            CLS_ProjectInfo oProject = GetProjectFromSys(Convert.ToInt32(ProjectId));
            if (oProject == null)
            {
                throw new Exception("No se encontró la configuración del proyecto [" + ProjectId + "], verifique si ha cambiado de localización.");
            }

            // Asigna valores de la configuración del proyecto a la configuración General
            GLOBAL.CONFIG = oProj.GetConnectionStringsObject(oProject);

            // Completa la configuración de la base de datos
            GLOBAL.CONFIG.CONN_STRING_SIST = GLOBAL.CONFIG.EstuderConnectionString;
            GLOBAL.CONFIG.CONN_STRING_PASS = GLOBAL.CONFIG.PassConnectionString;
            GLOBAL.CONFIG.CONN_STRING_BOOK = GLOBAL.CONFIG.SystemConnectionString;

            // Clave de sistema
            GLOBAL.CONFIG.CLAVE_SISTEMA = Resources.ProgramName;

            // Verifica la conexión de la base de datos
            if (!LORVAVEX.PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(GLOBAL.CONFIG.SystemConnectionString))
            {
                throw new Exception(string.Format("No se pudo establecer la conexión con el proyecto [{0}] \n\r" +
                                           "Verifique lo siguiente:\n\r" +
                                           "- Disponibilidad de conexión con la base de datos \n\r" +
                                           "- Archivo de configuración es correcto.\n\r" +
                                           "Comuníquese con personal de soporte de CHEQMASTER para verificar la configuración.", ProjectId));
            }
        }

        /// <summary>
        /// Inicio del monitoreo de solicitudes CFDI enviadas para descarga
        /// </summary>
        private void BeginMonitorSolicitudes()
        {
            // Detiene los timers mientras se procesa la actualización
            _tmrContador.Stop();
            _tmrMonitoreo.Stop();
            _tmrWaitSelector.Stop();

            // Carga las solicitudes en estatus pendiente de avance actualizando la referencia a la clase que procesa las solicitudes
            LoadProcesosVerificacion();

            // Validar las solicitudes
            ValidarSolicitudes();

            // Inicia el timer de selección de cola
            _tmrWaitSelector.Start();

            // Verifica que el intervalo de tiempo esté mayor a cero
            if (_intervalo > 0)
            {
                // Inicia el timer de monitoreo
                _tmrMonitoreo.Start();

                // Establece la próxima vuelta al proceso de monitoreo
                _inicio = DateTime.Now.AddSeconds(_intervalo);

                // Establece cuenta regresiva
                _tmrContador.Start();
            }
            else
            {
                _corriendo = false;
            }
        }

        /// <summary>
        /// Validar el estatus de las solicitudes enviadas para descargar
        /// </summary>
        private void ValidarSolicitudes()
        {
            List<CLS_SolicitudInfo> lbSolicitudes = _enVerificacion;

            Log(string.Format("Proceso de verificación, con {0} solicitudes pendientes", lbSolicitudes == null ? 0 : lbSolicitudes.Count));
            if (lbSolicitudes == null) { return; }

            for (int i = 0; i < lbSolicitudes.Count; i++)
            {
                try
                {
                    // Reference a la solicitud
                    CLS_SolicitudInfo itemSolicitudInfo = lbSolicitudes[i];

                    // Verifica que pueda utilizar su FIEL
                    if (!VerificaCredenciales(lbSolicitudes[i]))
                    {
                        throw new Exception(Resources.ExceptionNoFIELEx);
                    }

                    // Abre el proyecto asignado
                    OpenProject(itemSolicitudInfo.ProjectId);

                    // Verificar si ya se confirmo la descarga por el back office
                    if (itemSolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Terminada)
                    {
                        // Obtiene el archivo de monitoreo
                        var monitor = MonitorSAT.LoadFromFile(_monitorConfigFile);

                        if (monitor.EnEsperaDescarga == null) // Inicializa la lista
                        { monitor.EnEsperaDescarga = new List<MonitorSATEnEsperaDeDescarga>(); }

                        // Verificar que no se encuentre en espera de descarga
                        if (!monitor.EnEsperaDescarga.Exists(item => item.IdProyecto == itemSolicitudInfo.ProjectId &&
                                                                     item.IdSolicitudSAT == itemSolicitudInfo.IdSolicitud))
                        {
                            // Actualiza la clase de solicitud con el nuevo estatus
                            itemSolicitudInfo.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Aceptada;
                            itemSolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), itemSolicitudInfo.EstatusAuditaNET);

                            // Guarda la solicitud con este nuevo estado y vuelve a interntar
                            new CLS_Solicitud_BAL().Save(itemSolicitudInfo);
                        }

                        // Analizar la siguiente solicitud mientras se procesa ésta
                        continue;
                    }

                    // Notifica el proceso que está lanzando
                    MandarAvisos(i, Resources.MsgValidatingMonitor);

                    // Verificar solicitud
                    CLS_VerificacionInfo oCLS_VerificacionInfo = CLS_SATWSProcess.VerifyRequestWSSAT(ref itemSolicitudInfo);
                    if (oCLS_VerificacionInfo == null)
                    {
                        throw new Exception(Resources.ValidatingRequestMonitorFailMsg);
                    }

                    // Verifica si el estatus de la verificación es confirmar descarga
                    if (itemSolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Terminada)
                    {
                        // Guarda la verificación en base de datos
                        VerificacionESB oSolVerESB = new VerificacionESB();
                        oSolVerESB.Save(oCLS_VerificacionInfo);

                        // Verificar si ya se confirmo la descarga
                        new CLS_RequestService().UpdateStatusRequestOnServer(itemSolicitudInfo, Resources.DownloadConfirmMonitorMsg);

                        int[] aEstatus = new int[] { (int)CLS_SolicitudInfo.Estatus.Terminada,
                                                     (int)CLS_SolicitudInfo.Estatus.Descargada,
                                                     (int)CLS_SolicitudInfo.Estatus.Descargando,
                                                     (int)CLS_SolicitudInfo.Estatus.Extrayendo};

                        SolicitudESB oSolicitud = new SolicitudESB();
                        List<CLS_SolicitudInfo> lSolicitud = oSolicitud.GetEntityObjectByEstatus(aEstatus);

                        // Configuración de descarga automática
                        CLS_GeneralConfig_BAL oGC = new CLS_GeneralConfig_BAL();
                        CLS_GeneralConfig_Info oGCInfo = oGC.GetGeneralConfigInfo();

                        // Añade la solicitud a la cola de espera de descarga
                        if (lSolicitud != null && lSolicitud.Count > 0)
                        {
                            switch (oGCInfo.descargaAutomatica)
                            {
                                case CLS_GeneralConfig_Info.TipoDescarga.Preguntar:
                                    //Se lanza descarga automatica se decidio en el configurador 
                                    AddQueue(itemSolicitudInfo);
                                    break;

                                case CLS_GeneralConfig_Info.TipoDescarga.Automatica:
                                    AddQueue(itemSolicitudInfo);
                                    break;
                            }
                        }
                        else
                        {
                            switch (oGCInfo.descargaAutomatica)
                            {
                                case CLS_GeneralConfig_Info.TipoDescarga.Preguntar:
                                    //Se lanza descarga automatica se decidio en el configurador 
                                    AddQueue(itemSolicitudInfo);
                                    break;

                                case CLS_GeneralConfig_Info.TipoDescarga.Automatica:
                                    AddQueue(itemSolicitudInfo);
                                    break;
                            }
                        }
                    }
                    else if (itemSolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Aceptada)
                    {

                        int vVidaUtil = _monitor.Configuracion.HorasDeVida;
                        if (vVidaUtil > 0)
                        {
                            double lHorasProceso = (DateTime.Now - itemSolicitudInfo.FechaSolicitud).TotalHours;
                            if (lHorasProceso > vVidaUtil)
                            {
                                itemSolicitudInfo.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.NoRespondida;
                            }
                        }
                    }

                    // Asigna el estatus que retornó la verificación y aumenta en una vuelta el contador
                    itemSolicitudInfo.DescEstatusAuditaNET = Enum.GetName(typeof(CLS_SolicitudInfo.Estatus), itemSolicitudInfo.EstatusAuditaNET);
                    itemSolicitudInfo.NumVerificaciones++;

                    // Actualiza solicitud en el BO
                    new CLS_Solicitud_BAL().Save(itemSolicitudInfo);

                    // Lanza excepción al bloque CATCH que actualiza el estatus de la solicitud
                    throw new Exception(itemSolicitudInfo.DescEstatusAuditaNET);
                }
                catch (Exception ex)
                {
                    MandarAvisos(i, ex.Message);
                }
            }
        }

        /// <summary>
        /// Añade la solicitud a la cola de espera de descarga
        /// </summary>
        private void AddQueue(CLS_SolicitudInfo _solicitud)
        {
            lock (_monitorLock)
            try
            {
                // Obtiene el archivo de monitoreo
                _monitor = MonitorSAT.LoadFromFile(_monitorConfigFile);

                if (_monitor.EnEsperaDescarga == null) // Inicializa la lista
                { _monitor.EnEsperaDescarga = new List<MonitorSATEnEsperaDeDescarga>(); }

                // Añade la solicitud a la cola de espera
                _monitor.EnEsperaDescarga.Add(new MonitorSATEnEsperaDeDescarga
                {
                    NumDocSolicitud = _solicitud.Id, // Id interno de la solicitud
                    IdSolicitudSAT = _solicitud.IdSolicitud, // Id de la solicitud en el webservice,
                    IdProyecto = _solicitud.ProjectId, // Id del proyecto,
                    Prioridad = _monitor.EnEsperaDescarga.Count + 1 // Número de cola en la que se formará para iniciar la descarga
                });

                // Guarda el archivo
                _monitor.SaveToFile(_monitorConfigFile);
            }
            catch (Exception ex)
            {
                Log(string.Format("Proyecto: {0} Solicitud: {1} error al añadir a la cola de descarga: {2}", _solicitud.ProjectId, _solicitud.IdSolicitud, ex.Message));
            }
        }

        /// <summary>
        /// Actualiza el estatus de la solicitud que está en verificación
        /// </summary>
        private void MandarAvisos(int index, string mensaje)
        {
            _enVerificacion[index].DescEstatusAuditaNET = mensaje;
        }

        /// <summary>
        /// Lanzar el proceso de descarga de solicitud
        /// </summary>
        private void LaunchDownload(CLS_SolicitudInfo _solicitudInfo)
        {
            Log(string.Format(Resources.FormatMonitorLunchDownload, _solicitudInfo.ProjectId, _solicitudInfo.Id));

            // Lanza un proceso que ejecutara el programa de descarga de archivos
            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = Resources.DownloadFileName;
            string args = string.Format(Resources.FormatCallDownloadFile4, AppDomain.CurrentDomain.BaseDirectory, ".\\", GLOBAL.gUsuario.Login, GLOBAL.gUsuario.Password,
                                        Resources.LogTypeMark, _solicitudInfo.Id, _solicitudInfo.ProjectId);
            process.StartInfo.Arguments = args;
            process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
            process.Start();
        }

        /// <summary>
        /// Lanzar el proceso de importación de solicitud
        /// </summary>
        public void LaunchImport(CLS_SolicitudInfo _solicitudInfo)
        {
            Log(string.Format(Resources.FormatMonitorLunchImport, _solicitudInfo.ProjectId, _solicitudInfo.Id));

            // Lanza un proceso que ejecutara el programa de importación de archivos
            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = Resources.DownloadFileName;
            string args = string.Format(Resources.FormatCallDownloadFile4, AppDomain.CurrentDomain.BaseDirectory, ".\\", GLOBAL.gUsuario.Login, GLOBAL.gUsuario.Password,
                                        Resources.ImportTypeMark, _solicitudInfo.Id, _solicitudInfo.ProjectId);
            process.StartInfo.Arguments = args;
            process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
            process.Start();
        }

        /// <summary>
        /// Elimina los archivos de log que ya no se requieren
        /// </summary>
        private void DepurarArchivosLog()
        {
            try
            {
                DirectoryInfo dirLog = new DirectoryInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log"));
                if (dirLog.Exists)
                {
                    foreach (FileInfo file in dirLog.GetFiles(PatronArchivosLog, SearchOption.TopDirectoryOnly).Where(EsArchivoDepurable).ToArray())
                    {
                        try
                        {
                            if (file.Exists && file.Name.StartsWith(PrefijoArchivosLog))
                            {
                                file.Delete();
                            }
                        }
                        catch { }
                    }
                }
            }
            catch { }
        }

        private void Log(string message)
        {
            try
            {
                // Define en archivo
                string filename = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log");
                if (!Directory.Exists(filename))
                {
                    Directory.CreateDirectory(filename);
                }
                filename = Path.Combine(filename, string.Format("MonitorOut {0}.txt", DateTime.Now.ToString("yyyy-MM-dd")));

                // Añade el texto al log
                string text = String.Format("{0} ***** {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), message, Environment.NewLine);
                File.AppendAllText(filename, text);
            }
            catch (Exception ex)
            {
                Console.WriteLine("No se pudo escribir en el log: " + ex.Message);
            }
        }

        /// <summary>
        /// Escribe mensajes en el archivo de cola actual (Espera Descarga, Espera Importación, Descargando, Importando)
        /// </summary>
        /// <param name="message"></param>
        private void LogToCurrentQueue(string message)
        {
            try
            {
                // Define en archivo
                string filename = Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log"),
                                               string.Format("{0}.txt", DateTime.Now.ToString("yyyy-MM-dd")));

                // Verifica si existe el archivo
                if (File.Exists(filename))
                {
                    // Añade el texto al log
                    string text = String.Format("{0} ***** {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), message, Environment.NewLine);
                    File.AppendAllText(filename, text);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("No se pudo escribir en el log: " + ex.Message);
            }
        }

        /// <summary>
        /// Retorna el nombre absoluto del archivo en el directorio donde se encuentra la aplicación al llamar este método.
        /// </summary>
        /// <param name="FileName">Directorio o Nombre de archivo sin absolutizar</param>
        private string DirCompletoByFileName(string FileName)
        {
            // Si la ruta no tiene raíz, la combina con el directorio de la aplicación
            if (String.IsNullOrWhiteSpace(Path.GetPathRoot(FileName)))
            {
                return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName);
            }
            return FileName;
        }

        /// <summary>
        /// Obtiene los datos de conexion y demas informacion de un proyecto
        /// </summary>
        /// <param name="ProjectId">Id del proyecto mientras el resultado no sea 0 (cero)</param>
        public CLS_ProjectInfo GetProjectFromSys(int ProjectId)
        {
            List<CLS_ProjectInfo> Projects = DeserializeProjects();
            if (Projects != null && Projects.Count > 0)
            {
                return Projects.Find(Project => Project.Id == ProjectId);
            }
            return null;
        }

        /// <summary>
        /// Deserializa el archivo de  Minetra\Studer\Projects.xml donde se guarda info de la BD de proyectos esperando validar la calve encriptada
        /// </summary>
        public List<CLS_ProjectInfo> DeserializeProjects()
        {
            CLS_ProjectInfo oCLS_ProjectInfo;
            System.Data.DataSet ds;
            try
            {
                string vPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, GLOBAL.PATH_USERS);
                if (File.Exists(vPath))
                {
                    // Cargar el dataset
                    using (ds = new System.Data.DataSet("Projects"))
                    {
                        // Objetos para mantener los datos del DS
                        ds.ReadXml(vPath);

                        // Si tiene tablas y registros son proyectos
                        if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
                        {
                            // Inicalizar lista y recuperar datos del proyecto
                            List<CLS_ProjectInfo> projects = new List<CLS_ProjectInfo>();

                            foreach (DataRow oDR in ds.Tables[0].Rows)
                            {
                                // Crear el obj por registro
                                oCLS_ProjectInfo = new CLS_ProjectInfo();

                                // ID Proyecto
                                if (!oDR["IdProject"].Equals(DBNull.Value))
                                {
                                    oCLS_ProjectInfo.Id = Convert.ToInt32(PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["IdProject"].ToString()));
                                }

                                // Clave del proyecto
                                oCLS_ProjectInfo.ProjectKey = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["ProjectKey"].ToString().Trim());
                                // Nombre de Configuración
                                oCLS_ProjectInfo.ConfigurationName = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["ConfigName"].ToString().Trim());

                                //BOOK
                                oCLS_ProjectInfo.EbookDatabase = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EbookDB"].ToString().Trim());
                                oCLS_ProjectInfo.EbookPassword = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EbookPassword"].ToString().Trim());
                                oCLS_ProjectInfo.EbookServer = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EbookServer"].ToString().Trim());
                                oCLS_ProjectInfo.EbookUser = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EbookUser"].ToString().Trim());

                                //SIST - analitica
                                oCLS_ProjectInfo.EstuderDatabase = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EstuderDB"].ToString().Trim());
                                oCLS_ProjectInfo.EstuderPassword = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EstuderPassword"].ToString().Trim());
                                oCLS_ProjectInfo.EstuderServer = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EstuderServer"].ToString().Trim());
                                oCLS_ProjectInfo.EstuderUser = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["EstuderUser"].ToString().Trim());

                                //SIST - pass
                                oCLS_ProjectInfo.PasswordDatabase = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["CredentialDB"].ToString().Trim());
                                oCLS_ProjectInfo.PasswordPassword = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["CredentialPassword"].ToString().Trim());
                                oCLS_ProjectInfo.PasswordServer = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["CredentialServer"].ToString().Trim());
                                oCLS_ProjectInfo.PasswordUser = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["CredentialUser"].ToString().Trim());

                                // actualización de campos para nuevo modelo de licenciamiento
                                oCLS_ProjectInfo.LicenseObjectId = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["LicenseObjectId"].ToString().Trim());
                                oCLS_ProjectInfo.LicenseSerial = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(oDR["LicenseSerial"].ToString().Trim());

                                // añadir item a lista
                                projects.Add(oCLS_ProjectInfo);
                            }

                            // Retorna la lista con todas las configuraciones (solo 1 registro esperado)
                            return projects;
                        }
                    }
                }

                //No hay registros
                return null;
            }
            catch (Exception ex)
            {
                string error = String.Format("No se pudo abrir la base de datos donde se guardan los proyectos [Detalles: {0}]", ex.Message);
                Console.WriteLine(error);
                throw new Exception(error);
            }
        }

        /// <summary>
        /// Valida que la FIEl sea válida
        /// </summary>
        private bool VerificaCredenciales(CLS_SolicitudInfo _solicitudInfo)
        {
            try
            {
                // Referencia de variables para la llamada al verificar
                CLS_RequestService oCLS_RequestService = new CLS_RequestService();
                System.Xml.Linq.XDocument oXDocument;

                // Nodo de información de la solicitud
                Dictionary<string, string> oAtributo = new Dictionary<string, string> { { CLS_RequestService.ILLConstancias.IdSolicitud, _solicitudInfo.IdSolicitud } };

                // Lanza el método a consultar para retornar la respuesta del SAT
                System.Xml.Linq.XDocument oXDocEnvio = oCLS_RequestService.CreateXML_Call(
                                                                        CLS_RequestService.ILLMetodosServicios.SolicitudDescarga["NameMethod"],
                                                                        oAtributo);
                oXDocument = oCLS_RequestService.GetRequestSAT(oXDocEnvio);
                string codigoRespuesta = oCLS_RequestService.GetValueAttrib(
                                                                oXDocument, new string[] { CLS_RequestService.IMLRespuestas.SolicitudDescarga["NameNode"],
                                                                                                      CLS_RequestService.IMLRespuestas.SolicitudDescarga["Response"],
                                                                                                      "respuesta",
                                                                                                      CLS_RequestService.IMLRespuestas.SolicitudDescarga["cod_estatus"]});

                string mensaje = oCLS_RequestService.GetValueAttrib(oXDocument, new string[] { CLS_RequestService.IMLRespuestas.SolicitudDescarga["NameNode"],
                                                                                                        CLS_RequestService.IMLRespuestas.SolicitudDescarga["Response"],
                                                                                                        "respuesta",
                                                                                                        CLS_RequestService.IMLRespuestas.SolicitudDescarga["mensaje"]});

                string datosAdicionales = oCLS_RequestService.GetValueAttrib(oXDocument, new string[] { CLS_RequestService.IMLRespuestas.SolicitudDescarga["NameNode"],
                                                                                                                CLS_RequestService.IMLRespuestas.SolicitudDescarga["Response"],
                                                                                                                "respuesta",
                                                                                                                CLS_RequestService.IMLRespuestas.SolicitudDescarga["Error"] });

                // Verifica si el método retorna mensaje de error
                if (!string.IsNullOrEmpty(datosAdicionales))
                {
                    throw new Exception(datosAdicionales);
                }

                return Convert.ToInt32(codigoRespuesta) > 0;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

    }
}

/*
 * Manages the Windows service for this project and writes to the Windows event log. Install,
 * uninstall, start and stop each run sc.exe in a hidden window and wait for it to exit. Install
 * and uninstall then confirm the outcome with IsServiceInstalled, which uses ServiceController.
 * The service name is built the same way in every method: ServiceName, an underscore, then
 * CONFIG.ProjectCode. Each service method except IsServiceInstalled first checks whether the
 * service is installed and throws if it is missing, or if it already exists in the case of
 * install. Exceptions are rethrown to the caller.
 */
using System.Diagnostics;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using static LORVAVEX.PROCNASA.GLOBAL;
using System.ServiceProcess;

using System;

using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Static helpers with no state.
    /// </summary>
    public class CLS_GeneralFunctions_BAL
    {
        /// <summary>
        /// Base of the service name; CONFIG.ProjectCode is appended to it. For code X the name is
        /// AuditaNetService_X.
        /// </summary>
        public const string ServiceName = "AuditaNetService";


        /// <summary>
        /// Writes the entry with event id 0.
        /// </summary>
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType)
        {
            return EventLogWriteEntry(msg, EntryType, 0);
        }

        /// <summary>
        /// Registra eventos del servicio en el log de eventos de windows
        /// </summary>
        /// <param name="msg">Mensaje del evento</param>
        /// <param name="EntryType">Tipo de evento Error, Warning, Information</param>
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType, int EventId)
        {
            try
            {
                // Registers the source under the log name from resources the first time it is
                // missing. Any failure in this method is reported by returning false, not by
                // throwing.
                if (!EventLog.SourceExists(Properties.Resources.EventSource))
                {
                    EventLog.CreateEventSource(Properties.Resources.EventSource, Properties.Resources.EventRegisterName);
                }

                EventLog LogInfo = new EventLog(Properties.Resources.EventRegisterName);//application, system,security or Custom Name
                LogInfo.Source = Properties.Resources.EventSource;
                LogInfo.Log = Properties.Resources.EventRegisterName;
                LogInfo.WriteEntry(msg, EntryType, EventId);//entrytype(Information, Warning, Error
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine("eventlog_write_entry_error" + ex.Message);
                return false;
            }
        }


        /// <summary>
        /// Instala el servicio, con los datos definidos en el proyecto actual
        /// </summary>
        public static void InstallService()
        {
            try
            {
                // This is the name passed to sc. The display name shown to users is
                // CONFIG.ProjectName followed by "Service".
                string serviceDisplayName = string.Format("{0}_{1}", ServiceName, CONFIG.ProjectCode);

                if (IsServiceInstalled())
                {
                    throw new Exception("service_already_installed");
                    //Servicio ya registrado
                }

                // The executable is expected in the application's base directory.
                string servicePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNETservice.exe");
                if (!File.Exists(servicePath))
                {
                    throw new Exception("service_executable_not_found");
                    //No se encontró el servicio
                }

                Process process = new Process();
                process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                process.StartInfo.FileName = "sc.exe";
                // The sc syntax needs a space after each "=" option. "start= auto" registers the
                // service to start automatically.
                process.StartInfo.Arguments = $"create \"{serviceDisplayName}\" binpath= \"{servicePath}\" DisplayName= \"{CONFIG.ProjectName}Service\" start= auto";
                process.StartInfo.Verb = "runas";
                process.Start();
                // Waits so that the check below sees the finished result. The sc exit code is not
                // read, so success is judged only by IsServiceInstalled.
                process.WaitForExit();

                if (!IsServiceInstalled())
                {
                    throw new Exception("service_install_error");
                    //Error al instalar el servicio
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Desinstala el servicio
        /// </summary>
        public static void UninstallService()
        {
            try
            {

                if (!IsServiceInstalled())
                {
                    throw new Exception("service_not_found"); //No existe el servicio
                }

                string serviceDisplayName = string.Format("{0}_{1}", ServiceName, CONFIG.ProjectCode);

                Process process = new Process()
                {
                    StartInfo = { WindowStyle = ProcessWindowStyle.Hidden, FileName = "sc.exe", Arguments = $"delete \"{serviceDisplayName}\"", Verb = "runas" }
                };
                process.Start();
                process.WaitForExit();

                // The service still being found after the delete counts as a failure.
                if (IsServiceInstalled())
                {
                    throw new Exception("service_uninstall_error");//Error al desinstalar el servicio
                }

            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// Inicia el servicio
        /// </summary>
        public static void StartService()
        {
            try
            {
                if (!IsServiceInstalled())
                {
                    throw new Exception("service_not_found"); //No existe el servicio
                }

                string serviceDisplayName = string.Format("{0}_{1}", ServiceName, CONFIG.ProjectCode);
                Process process = new Process()
                {
                    StartInfo = { WindowStyle = ProcessWindowStyle.Hidden, FileName = "sc.exe", Arguments = $"start \"{serviceDisplayName}\"", Verb = "runas" }
                };
                // The start is not confirmed here. Callers can check with IsServiceRunning.
                process.Start();
                process.WaitForExit();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// Detiene el servicio
        /// </summary>
        public static void StopService()
        {
            try
            {
                if (!IsServiceInstalled())
                {
                    throw new Exception("service_not_found"); //No existe el servicio
                }

                string serviceDisplayName = string.Format("{0}_{1}", ServiceName, CONFIG.ProjectCode);
                Process process = new Process()
                {
                    StartInfo = { WindowStyle = ProcessWindowStyle.Hidden, FileName = "sc.exe", Arguments = $"stop \"{serviceDisplayName}\"", Verb = "runas" }
                };
                // The stop is not confirmed here. Callers can check with IsServiceStopped.
                process.Start();
                process.WaitForExit();
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Verifica si el servicio se está ejecutando; si no está instalado manda una excepción
        /// </summary>
        public static bool IsServiceRunning()
        {
            try
            {

                if (!IsServiceInstalled())
                {
                    throw new Exception("service_not_found"); //No existe el servicio
                }

                string serviceDisplayName = string.Format("{0}_{1}", ServiceName, CONFIG.ProjectCode);

                ServiceController ServiceInstance = new ServiceController(serviceDisplayName);
                // Returns true only for Running. Pending states such as StartPending return false.
                return ServiceInstance.Status == ServiceControllerStatus.Running;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// Verifica si el servicio está detenido; si no está instalado manda una excepción
        /// </summary>
        public static bool IsServiceStopped()
        {
            try
            {
                if (!IsServiceInstalled())
                {
                    throw new Exception("service_not_found"); //No existe el servicio
                }

                string serviceDisplayName = string.Format("{0}_{1}", ServiceName, CONFIG.ProjectCode);
                ServiceController ServiceInstance = new ServiceController(serviceDisplayName);
                // Returns true only for Stopped. StopPending returns false.
                return ServiceInstance.Status == ServiceControllerStatus.Stopped;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// Verifica si el servicio está instalado
        /// </summary>
        public static bool IsServiceInstalled()
        {
            // Reading Status throws when no service with this name exists. Any exception, for that
            // or any other reason, is treated as not installed.
            try
            {
                string serviceDisplayName = string.Format("{0}_{1}", ServiceName, CONFIG.ProjectCode);
                ServiceController ServiceInstance = new ServiceController(serviceDisplayName);
                ServiceControllerStatus status = ServiceInstance.Status;
                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }
    }
}

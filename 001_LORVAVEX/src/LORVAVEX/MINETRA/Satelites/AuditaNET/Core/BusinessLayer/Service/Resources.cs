namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Textos y nombres del monitor de solicitudes; los demás recursos del satélite los hereda de Properties.Resources.
    /// </summary>
    public class Resources : LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources
    {
        internal Resources()
        {
        }

        /// <summary>Archivo con los proyectos registrados en el monitor (junto al programa).</summary>
        public static string ProjectsFileName { get { return "Projects.xml"; } }

        /// <summary>Programa que ejecuta la descarga o la importación de una solicitud (CLS_Execute.ExecuteOption).</summary>
        public static string DownloadFileName { get { return "AuditaNET.Host.exe"; } }

        /// <summary>Argumentos del programa: {0} carpeta, {1} ruta relativa, {2} usuario, {3} contraseña, {4} opción, {5} solicitud, {6} proyecto.</summary>
        public static string FormatCallDownloadFile4 { get { return "{2} {3} {4} {5} id={6}"; } }

        /// <summary>Opción de CLS_Execute que descarga los paquetes de una solicitud.</summary>
        public static string LogTypeMark { get { return "DescargarCfdi"; } }

        /// <summary>Opción de CLS_Execute que importa los paquetes de una solicitud.</summary>
        public static string ImportTypeMark { get { return "ProcessCfdi"; } }

        public static string FormatMonitorLunchDownload { get { return "Lanzando la descarga del proyecto {0}, solicitud {1}."; } }

        public static string FormatMonitorLunchImport { get { return "Lanzando la importación del proyecto {0}, solicitud {1}."; } }

        public static string ExceptionNoFIELEx { get { return "No se encontró una FIEL vigente para la solicitud."; } }

        public static string MsgValidatingMonitor { get { return "Verificando la solicitud con el SAT."; } }

        public static string ValidatingRequestMonitorFailMsg { get { return "No se pudo verificar la solicitud con el SAT."; } }

        public static string DownloadConfirmMonitorMsg { get { return "El SAT confirmó los paquetes de la solicitud, en espera de descarga."; } }
    }
}

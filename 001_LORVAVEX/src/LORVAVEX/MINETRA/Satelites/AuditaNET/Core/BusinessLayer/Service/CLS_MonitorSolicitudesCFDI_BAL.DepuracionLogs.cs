using System;
using System.IO;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesCFDI_BAL
    {
        #region "Depuración de logs"

        /// <summary>
        /// Prefijo de los archivos de log del monitor (ver Log: "MonitorOut yyyy-MM-dd.txt")
        /// </summary>
        private const string PrefijoArchivosLog = "MonitorOut ";

        /// <summary>
        /// Patrón de búsqueda de los archivos de log del monitor
        /// </summary>
        private const string PatronArchivosLog = PrefijoArchivosLog + "*.txt";

        /// <summary>
        /// Días que se conservan los archivos de log
        /// </summary>
        private const int DiasConservarLog = 30;

        /// <summary>
        /// Indica si el archivo de log ya no se requiere: su última escritura es anterior a los días que se conservan
        /// </summary>
        private static bool EsArchivoDepurable(FileInfo archivo)
        {
            return archivo.LastWriteTime.Date < DateTime.Today.AddDays(-DiasConservarLog);
        }

        #endregion "Depuración de logs"
    }
}

using System;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    /// <summary>
    /// Acceso a datos de la lista de RFC en el artículo 69-B (book RFCArticulo69B).
    /// </summary>
    public class CLS_Articulo69BDAL
    {
        public const string BookName = "RFCArticulo69B";

        public CLS_Articulo69BDAL()
        {
            if (!string.IsNullOrEmpty(GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            }
        }

        public string ConnectionString { get; set; }

        /// <summary>
        /// Historial de estatus de los RFC en la lista 69-B (RFC, Estado, Tipo, Fecha, Origen).
        /// </summary>
        public DataTable GetListaRFCHistorial()
        {
            string table = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(table))
            {
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }

            return SqlHelper.ExecuteDatatable(string.Format("SELECT RFC, EstatusInvestigacion AS Estado, Tipo, FechaValidacionRFC AS Fecha, Origen FROM {0} WHERE IsArticulo69 = 1", table), ConnectionString);
        }
    }
}

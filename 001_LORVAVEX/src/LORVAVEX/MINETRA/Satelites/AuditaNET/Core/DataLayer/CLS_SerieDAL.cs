/*
 * Reads the active series rows from the table registered under the Aud_Series book prefix and maps
 * each one to a CLS_SerieInfo. GetSeriesTable resolves the physical table name through CLS_MAESTRA
 * on every call and runs the query with this instance's ConnectionString. GetSeries calls it and
 * converts the rows, so the connection string must be set before either method is used. Nothing is
 * cached between calls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    internal class CLS_SerieDAL
    {
        #region CONFIG
        /// <summary>
        /// Book prefix handed to GetHeaderTableName; the real table name is looked up from it each
        /// time a query runs.
        /// </summary>
        public const string m_BookNamePrefix = "Aud_Series";
        public string ConnectionString { get; set; }
        private string TableName = string.Empty;

        /// <summary>
        /// Constructor de clase
        /// </summary>        
        public CLS_SerieDAL()
        {
            // The property is filled only when the global system connection string is non-empty.
            // Otherwise it stays null until a caller assigns it, and a caller may also overwrite
            // it after construction.
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            { ConnectionString = CONFIG.SystemConnectionString; }
        }
        #endregion

        #region GET
        /// <summary>
        /// Obtiene las series activas configuradas en el sistema.
        /// Retorna conjunto de series validas
        /// </summary>        
        public List<CLS_SerieInfo> GetSeries()
        {
            try
            {
                var tabla = this.GetSeriesTable();
                List<CLS_SerieInfo> series = new List<CLS_SerieInfo>();
                // A null or empty table yields an empty list, never null.
                if (tabla != null && tabla.Rows.Count > 0)
                {
                    foreach (DataRow info in tabla.Rows)
                    {
                        // Columns checked with IsNull fall back to fixed defaults when the stored
                        // value is NULL: OperationType and NextFolio become 1, Active and
                        // IsRetencion false, BookId 0 and OmitirFactura true. Serie is trimmed, so
                        // a stored "A  " comes back as "A".
                        series.Add(new CLS_SerieInfo
                        {
                            Id = info["num_doc"] != null ? Convert.ToInt32(info["num_doc"]) : 0,
                            RFC = info["rfc"] != null ? info["rfc"].ToString() : "",
                            OperationType = !info.IsNull("operationtype") ? Convert.ToInt32(info["operationtype"]) : 1,
                            Serie = info["series"] != null ? info["series"].ToString().Trim() : "",
                            Active = !info.IsNull("active") ? Convert.ToBoolean(info["active"]) : false,
                            NextFolio = !info.IsNull("nextFolio") ? Convert.ToInt64(info["nextFolio"]) : 1,
                            BookId = !info.IsNull("BookId") ? Convert.ToInt32(info["BookId"]) : 0,
                            IsRetencion = !info.IsNull("IsRetencion") ? Convert.ToBoolean(info["IsRetencion"]) : false,
                            TimbraFactura = info["TimbraFactura"] != null ? info["TimbraFactura"].ToString() : "",
                            OmitirFactura = !info.IsNull("OmitirFactura") ? Convert.ToBoolean(info["OmitirFactura"]) : true
                        });
                    }
                }

                return series;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Obtiene la tabla de series activas configuradas en el sistema.
        /// Retorna conjunto de series validas
        /// </summary>        
        public DataTable GetSeriesTable()
        {
            try
            {                
                var mbook = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                string bookname = mbook.GetHeaderTableName(m_BookNamePrefix);
                // Only rows with a positive num_doc and Active = 1 are returned, so inactive
                // series never reach GetSeries.
                string query = String.Format(@"select * from {0} where (num_doc>0) and (Active=1)", bookname);

                DataTable tabla = SqlHelper.ExecuteDatatable(query, ConnectionString);
                return tabla;
            }
            catch (Exception ex)
            {
                throw ex;
            }

        }
        #endregion

    }
}

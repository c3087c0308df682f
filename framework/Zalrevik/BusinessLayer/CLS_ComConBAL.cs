using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Compañías del control de operaciones (libro ComCon) del proyecto abierto.
    /// </summary>
    public class CLS_ComConBAL
    {
        public const string BOOK_NAME = "ComCon";

        /// <summary>Compañías registradas; vacía si el proyecto no tiene el libro.</summary>
        public List<CLS_CompConInfo> GetEntityObjects()
        {
            List<CLS_CompConInfo> companias = new List<CLS_CompConInfo>();
            CLS_MAESTRA maestra = new CLS_MAESTRA();
            string tabla = maestra.GetHeaderTableName(BOOK_NAME);
            if (string.IsNullOrWhiteSpace(tabla)) return companias;
            DataTable table = new DataTable();
            using (SqlConnection cn = new SqlConnection(maestra.ConnectionString))
            using (SqlDataAdapter da = new SqlDataAdapter(string.Format("SELECT Rfc FROM [{0}]", tabla.Replace("]", "]]")), cn))
            {
                da.Fill(table);
            }
            foreach (DataRow row in table.Rows)
            {
                companias.Add(new CLS_CompConInfo { Rfc = row["Rfc"].ToString() });
            }
            return companias;
        }
    }
}

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Agrupaciones (clasificación) de los comprobantes del SAT (book AgrupacionesSAT).
    /// </summary>
    public class CLS_AgrupacionesSAT_BAL
    {
        public const string BookName = "AgrupacionesSAT";
        public const string SinClasificar = "Sin clasificar";
        private readonly CLS_AgrupacionesSATFieldNames fieldNames = new CLS_AgrupacionesSATFieldNames();

        public string ConnectionString { get; set; } = GLOBAL.CONFIG.SystemConnectionString;

        /// <summary>
        /// Agrupaciones predeterminadas.
        /// </summary>
        public List<CLS_AgrupacionesInfo> GetAgreupacionesDefault()
        {
            return GetAgrupaciones(string.Format("{0} = 1", fieldNames.IsDefault));
        }

        /// <summary>
        /// Agrupación "Sin clasificar" del origen y tipo de comprobante dados.
        /// </summary>
        public CLS_AgrupacionesInfo GetAgrupacionSinClasificar(string Origen, string TipoComprobante)
        {
            List<CLS_AgrupacionesInfo> agrupaciones = GetAgrupaciones(string.Format("{0} = @nombre AND {1} = @origen AND {2} = @tipo", fieldNames.Nombre, fieldNames.Origen, fieldNames.TipoComprobante),
                new SqlParameter("@nombre", SinClasificar), new SqlParameter("@origen", Origen ?? string.Empty), new SqlParameter("@tipo", TipoComprobante ?? string.Empty));
            return agrupaciones.Count > 0 ? agrupaciones[0] : null;
        }

        private List<CLS_AgrupacionesInfo> GetAgrupaciones(string Filter, params SqlParameter[] Parameters)
        {
            string headerTableName = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(headerTableName))
            {
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }

            DataTable dt = new DataTable();
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand(string.Format("SELECT {0}, {1} FROM {2} WHERE {3} ORDER BY {0}", fieldNames.Id, fieldNames.Descripcion, headerTableName, Filter), connection))
            {
                command.Parameters.AddRange(Parameters);
                new SqlDataAdapter(command).Fill(dt);
            }

            List<CLS_AgrupacionesInfo> agrupaciones = new List<CLS_AgrupacionesInfo>();
            foreach (DataRow row in dt.Rows)
            {
                agrupaciones.Add(new CLS_AgrupacionesInfo { Id = Convert.ToInt32(row[fieldNames.Id]), Descripcion = row[fieldNames.Descripcion].ToString() });
            }
            return agrupaciones;
        }
    }
}

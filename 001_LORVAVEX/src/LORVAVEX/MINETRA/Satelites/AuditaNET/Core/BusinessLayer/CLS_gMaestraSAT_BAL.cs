using System;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Reglas de negocio de la maestra de comprobantes del SAT (book gMaestraSAT), sobre CLS_gMaestraSAT_DAL.
    /// </summary>
    public class CLS_gMaestraSAT_BAL
    {
        private const string BookName = "gMaestraSAT";
        private const string TablaUUIDs = "#UUIDS_TMP";
        private CLS_gMaestraSAT_DAL gMaestraSATDAL = new CLS_gMaestraSAT_DAL();
        private bool isMisatix;

        public string ConnectionString
        {
            get { return gMaestraSATDAL.ConnectionString; }
            set { gMaestraSATDAL.ConnectionString = value; }
        }

        /// <summary>
        /// Indica si la licencia es de un cliente MISATIX (importa su addenda).
        /// </summary>
        public void SetIsMisatix(bool IsMisatix)
        {
            isMisatix = IsMisatix;
        }

        public DataTable GetTableSchema(string Book, string Tipo)
        {
            return gMaestraSATDAL.GetTableSchema(Book, Tipo);
        }

        /// <summary>
        /// Devuelve la versión del comprobante (3.2, 3.3, 4.0) según el atributo version del nodo Comprobante.
        /// </summary>
        public string GetVersionComprobante(string XML)
        {
            if (string.IsNullOrWhiteSpace(XML))
            {
                return string.Empty;
            }

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(XML);
            XmlElement comprobante = xmlDoc.DocumentElement;
            string version = comprobante.GetAttribute("Version");
            if (string.IsNullOrEmpty(version))
            {
                version = comprobante.GetAttribute("version");
            }

            return version;
        }

        public CLS_gMaestraInfo GetEntityObjectByUUID(string UUID, string Connection)
        {
            return gMaestraSATDAL.GetEntityObjectsByUUID_Estatus(UUID, Connection);
        }

        /// <summary>
        /// Actualiza en el satélite el estatus de cancelación del comprobante.
        /// </summary>
        public bool CancelOnSatellite(CLS_gMaestraInfo gMaestraInfo, CLS_gMaestraSATFieldNames FieldNames)
        {
            return gMaestraSATDAL.Update(gMaestraInfo, FieldNames) > 0;
        }

        #region UUIDs a sobreescribir

        public void CreateTableUUIDS_TMP(ref SqlTransaction Transaction)
        {
            Execute(string.Format("CREATE TABLE {0} ({1} VARCHAR(50) NOT NULL)", TablaUUIDs, CLS_MAESTRA.FieldNames.UUID), Transaction);
        }

        /// <summary>
        /// Borra de la maestra los comprobantes cuyos UUID están en la tabla temporal, para importarlos de nuevo.
        /// </summary>
        public void ExecDeleteUUIDs(ref SqlTransaction Transaction)
        {
            string headerTableName = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            if (string.IsNullOrEmpty(headerTableName))
            {
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }

            Execute(string.Format("DELETE M FROM {0} M INNER JOIN {1} T ON M.{2} = T.{2}", headerTableName, TablaUUIDs, CLS_MAESTRA.FieldNames.UUID), Transaction);
        }

        public void DROPTableUUIDS_TMP(ref SqlTransaction Transaction)
        {
            Execute(string.Format("IF OBJECT_ID('tempdb..{0}') IS NOT NULL DROP TABLE {0}", TablaUUIDs), Transaction);
        }

        private static void Execute(string Query, SqlTransaction Transaction)
        {
            using (SqlCommand command = new SqlCommand(Query, Transaction.Connection, Transaction))
            {
                command.CommandTimeout = 0;
                command.ExecuteNonQuery();
            }
        }

        #endregion
    }
}

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso al libro maestro de comprobantes (gMaestra). Cada satélite indica su libro y los nombres de sus campos.
    /// </summary>
    public class CLS_gMaestraDAL
    {
        #region Variables
        /// <summary>Tabla física del encabezado del libro, resuelta en la última operación.</summary>
        protected string headerTableName;
        private CLS_gMaestraInfo.FieldNames _FieldName = new CLS_gMaestraInfo.FieldNames();
        #endregion

        #region Propiedades
        public string ConnectionString { get; set; }

        public virtual string BookName
        {
            get { return "gMaestra"; }
        }

        public virtual CLS_gMaestraInfo.FieldNames FieldName
        {
            get { return _FieldName; }
        }
        #endregion

        #region Libros

        /// <summary>Tabla física del encabezado de un libro.</summary>
        public string GetHeaderTableName(string BookName)
        {
            return new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
        }

        /// <summary>Tabla física del detalle de un libro.</summary>
        public string GetDetailTableName(string BookName)
        {
            return new CLS_MAESTRA { ConnectionString = ConnectionString }.GetDetailTableName(BookName);
        }

        #endregion

        #region Actualización

        /// <summary>Actualiza el comprobante en el libro con los nombres de campos del DAL.</summary>
        public virtual int Update(CLS_gMaestraInfo gMaestraInfo)
        {
            return Update(gMaestraInfo, FieldName);
        }

        /// <summary>Actualiza el comprobante en el libro con los nombres de campos indicados.</summary>
        public virtual int Update(CLS_gMaestraInfo gMaestraInfo, CLS_gMaestraInfo.FieldNames FieldName)
        {
            if (gMaestraInfo == null) return 0;
            List<CLS_FieldValues> campos = new List<CLS_FieldValues>
            {
                new CLS_FieldValues(FieldName.uuid, gMaestraInfo.uuid, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.Serie, gMaestraInfo.Serie, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.Folio, gMaestraInfo.Folio, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.FechaTimbrado, gMaestraInfo.FechaTimbrado, ModEnums.FieldType.DateTime),
                new CLS_FieldValues(FieldName.Origen, gMaestraInfo.Origen, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.RFCEmisor, gMaestraInfo.RFCEmisor, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.RFCReceptor, gMaestraInfo.RFCReceptor, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.RazonSocialEmisor, gMaestraInfo.RazonSocialEmisor, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.RazonSocialReceptor, gMaestraInfo.RazonSocialReceptor, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.Subtotal, gMaestraInfo.Subtotal, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(FieldName.Iva, gMaestraInfo.Iva, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(FieldName.Total, gMaestraInfo.Total, ModEnums.FieldType.Decimal),
                new CLS_FieldValues(FieldName.TipoComprobante, gMaestraInfo.TipoComprobante, ModEnums.FieldType.Text),
                new CLS_FieldValues(FieldName.Cancelado, gMaestraInfo.Cancelado, ModEnums.FieldType.TrueFalse),
                new CLS_FieldValues(FieldName.XML, gMaestraInfo.XML, ModEnums.FieldType.Text)
            };
            headerTableName = GetHeaderTableName(BookName);
            if (string.IsNullOrWhiteSpace(headerTableName)) return 0;
            return Functions.UpdateinBook(BookName, campos, null, gMaestraInfo.ID, ConnectionString);
        }

        #endregion

        #region Consultas

        /// <summary>Comprobantes timbrados entre dos fechas (yyyyMMdd), con o sin cancelados, de un origen o de todos.</summary>
        public virtual DataTable GetRangofechas(string FechaInicial, string FechaFinal, bool MostrarCancelados, string Origen)
        {
            headerTableName = GetHeaderTableName(BookName);
            string sql = string.Format("SELECT * FROM [{0}] WHERE [{1}] >= @FechaInicial AND [{1}] < DATEADD(day, 1, @FechaFinal) AND [{2}] = @Cancelado{3}",
                headerTableName, FieldName.FechaTimbrado, FieldName.Cancelado, string.IsNullOrEmpty(Origen) ? string.Empty : string.Format(" AND [{0}] = @Origen", FieldName.Origen));
            using (SqlConnection cn = new SqlConnection(new CLS_MAESTRA { ConnectionString = ConnectionString }.ConnectionString))
            using (SqlCommand cmd = new SqlCommand(sql, cn))
            {
                cmd.Parameters.AddWithValue("@FechaInicial", FechaInicial);
                cmd.Parameters.AddWithValue("@FechaFinal", FechaFinal);
                cmd.Parameters.AddWithValue("@Cancelado", MostrarCancelados);
                cmd.Parameters.AddWithValue("@Origen", Origen ?? string.Empty);
                DataTable table = new DataTable();
                new SqlDataAdapter(cmd).Fill(table);
                return table;
            }
        }

        /// <summary>Comprobante (con su estatus ante el SAT) por UUID, o null si no está en el libro.</summary>
        public CLS_gMaestraInfo GetEntityObjectsByUUID_Estatus(string UUID, CLS_gMaestraInfo.FieldNames FieldName, string ConnectionString)
        {
            headerTableName = new CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
            string sql = string.Format("SELECT TOP 1 * FROM [{0}] WHERE [{1}] = @UUID", headerTableName, FieldName.uuid);
            DataTable table = new DataTable();
            using (SqlConnection cn = new SqlConnection(ConnectionString))
            using (SqlCommand cmd = new SqlCommand(sql, cn))
            {
                cmd.Parameters.AddWithValue("@UUID", UUID);
                new SqlDataAdapter(cmd).Fill(table);
            }
            if (table.Rows.Count == 0) return null;
            DataRow row = table.Rows[0];
            Func<string, object> valor = campo => table.Columns.Contains(campo) && row[campo] != DBNull.Value ? row[campo] : null;
            return new CLS_gMaestraInfo
            {
                ID = Convert.ToInt32(valor(FieldName.ID) ?? 0),
                uuid = Convert.ToString(valor(FieldName.uuid)),
                Serie = Convert.ToString(valor(FieldName.Serie)),
                Folio = Convert.ToString(valor(FieldName.Folio)),
                RFCEmisor = Convert.ToString(valor(FieldName.RFCEmisor)),
                RFCReceptor = Convert.ToString(valor(FieldName.RFCReceptor)),
                TipoComprobante = Convert.ToString(valor(FieldName.TipoComprobante)),
                Origen = Convert.ToString(valor(FieldName.Origen)),
                Total = Convert.ToDouble(valor(FieldName.Total) ?? 0),
                Cancelado = Convert.ToBoolean(valor(FieldName.Cancelado) ?? false),
                EstatusSAT = Convert.ToString(valor(FieldName.EstatusSAT)),
                FechaIniSAT = Convert.ToString(valor(FieldName.FechaIniSAT)),
                FechaUltSAT = Convert.ToString(valor(FieldName.FechaUltSAT)),
                FechaCancelacion = Convert.ToDateTime(valor(FieldName.FechaCancelacion) ?? DateTime.MinValue)
            };
        }

        #endregion

        #region Folios

        /// <summary>Folio actual (el siguiente por asignar) del libro.</summary>
        public int GetFolioOnly(string BookName)
        {
            SqlConnection cn = null; SqlTransaction tran = null;
            return GetFolioOnly(BookName, ref cn, ref tran);
        }

        /// <summary>Folio actual (el siguiente por asignar) del libro, dentro de la transacción indicada.</summary>
        public int GetFolioOnly(string BookName, ref SqlConnection Connection, ref SqlTransaction Transaction)
        {
            return RunScalar("SELECT ACTUAL_FOLIO FROM [Book_Template] WHERE BOOK_NAME = @Book", Connection, Transaction,
                new SqlParameter("@Book", BookName));
        }

        /// <summary>Avanza el folio del libro por los registros agregados y regresa el nuevo folio actual.</summary>
        public int GetFolio(string BookName, int Count)
        {
            SqlConnection cn = null; SqlTransaction tran = null;
            return GetFolio(BookName, Count, ref cn, ref tran);
        }

        /// <summary>Avanza el folio del libro por los registros agregados, dentro de la transacción indicada.</summary>
        public int GetFolio(string BookName, int Count, ref SqlConnection Connection, ref SqlTransaction Transaction)
        {
            return RunScalar("UPDATE [Book_Template] SET ACTUAL_FOLIO = ACTUAL_FOLIO + @Count OUTPUT INSERTED.ACTUAL_FOLIO WHERE BOOK_NAME = @Book",
                Connection, Transaction, new SqlParameter("@Book", BookName), new SqlParameter("@Count", Count));
        }

        /// <summary>Siguiente llave de renglón de la tabla de detalle de un libro.</summary>
        public int GetNextId(string TableName)
        {
            SqlConnection cn = null; SqlTransaction tran = null;
            return GetNextId(TableName, ref cn, ref tran);
        }

        /// <summary>Siguiente llave de renglón de la tabla de detalle de un libro, dentro de la transacción indicada.</summary>
        public int GetNextId(string TableName, ref SqlConnection Connection, ref SqlTransaction Transaction)
        {
            return RunScalar(string.Format("SELECT ISNULL(MAX([{0}]), 0) + 1 FROM [{1}]", FieldNames.DetailID, TableName.Replace("]", "]]")), Connection, Transaction);
        }

        /// <summary>Ejecuta un escalar entero en la conexión y transacción dadas, o en una conexión propia.</summary>
        private int RunScalar(string Sql, SqlConnection Connection, SqlTransaction Transaction, params SqlParameter[] Parameters)
        {
            bool propia = Connection == null;
            SqlConnection cn = propia ? new SqlConnection(new CLS_MAESTRA { ConnectionString = ConnectionString }.ConnectionString) : Connection;
            try
            {
                if (cn.State != ConnectionState.Open) cn.Open();
                using (SqlCommand cmd = new SqlCommand(Sql, cn, Transaction))
                {
                    cmd.Parameters.AddRange(Parameters);
                    object result = cmd.ExecuteScalar();
                    return result == null || result == DBNull.Value ? 0 : Convert.ToInt32(result);
                }
            }
            finally
            {
                if (propia) cn.Dispose();
            }
        }

        #endregion

        #region Utilerías

        /// <summary>Formatos con los que el DAL escribe los datos que van a SQL Server.</summary>
        protected static class Info_Data
        {
            /// <summary>Fecha y hora ISO 8601, que SQL Server lee igual con cualquier idioma o DATEFORMAT.</summary>
            public const string SQL_fechaHora = "yyyy-MM-ddTHH:mm:ss";
        }

        /// <summary>Corta el texto al largo de la columna.</summary>
        protected static string Truncate(string Value, int MaxLength)
        {
            if (string.IsNullOrEmpty(Value) || Value.Length <= MaxLength) return Value;
            return Value.Substring(0, MaxLength);
        }

        #endregion
    }
}

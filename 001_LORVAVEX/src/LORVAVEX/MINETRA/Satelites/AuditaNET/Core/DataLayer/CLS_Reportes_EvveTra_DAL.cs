/*
 * Produces the expenses report for a date range and tax id by calling a stored procedure and
 * reshaping its rows into a two-table DataSet. GetReporteEgresos fetches the rows, and
 * BuildDatasetEgresos folds voucher rows (ID_VALE = 0) in pairs into one summed parent row,
 * keeping both originals as child rows. InsertRows copies those child rows.
 * VerifyStoreProcedureEgresos creates the stored procedure from an embedded script when the
 * database has none with that name.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Collections;
using System.Text;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_Reportes_EvveTra_DAL
    {
        #region Properties
        private string _connectionString = null;
        public string ConnectionString
        {
            get { return _connectionString; }
            set { _connectionString = value; }
        }
        #endregion
        /// <summary>
        /// One procedure name is used both to run the report and to check the procedure exists, so
        /// the two stay in step.
        /// </summary>
        private string _getReporteEgresos = "SP_REPORT_EGRESOS_EVVETRA";
        #region Constructores
        public CLS_Reportes_EvveTra_DAL()
        {
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
        }
        #endregion
        #region [Egresos]
        /// <summary>
        /// Returns null when the procedure yields no rows. A null RFC throws on Trim and, like
        /// other failures, comes back wrapped with the report error text.
        /// </summary>
        public DataSet GetReporteEgresos(DateTime FHAINI, DateTime FHAFN, string RFC)
        {
            Hashtable ht = new Hashtable();
            try
            {
                ht.Add("@FHA_INI", FHAINI.ToString(PROCNASA.GLOBAL.FORMATS.DATE));
                ht.Add("@FHA_FN", FHAFN.ToString(PROCNASA.GLOBAL.FORMATS.DATE));
                ht.Add("@RFC", RFC.Trim());
                DataTable dt = PROCNASA.DataAccess.SqlHelper.GetTableFromStoredProcedure(_getReporteEgresos, ht, ConnectionString, 999);
                if (dt != null && dt.Rows.Count > 0)
                {
                    return BuildDatasetEgresos(dt);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al generar el reporte de Combu Express {0}", ex.Message));
            }
        }
        /// <summary>
        /// Voucher rows are taken in consecutive pairs (0,1), (2,3) and so on. An odd last row is
        /// left as it is; with 5 rows, row 4 is not touched. Select returns an array snapshot, so
        /// removing rows from the table does not shift the indexes.
        /// </summary>
        private DataSet BuildDatasetEgresos(DataTable sourceTable)
        {
            try
            {
                if (sourceTable != null && sourceTable.Rows.Count > 0)
                {
                    DataSet ds = new DataSet();
                    DataTable dtOthers = new DataTable();
                    DataRow[] egresosVales = sourceTable.Select("ID_VALE = 0");
                    if (egresosVales != null && egresosVales.Length > 0)
                    {
                        dtOthers.Columns.Add("TOTAL", typeof(Double));
                        dtOthers.Columns.Add("TOTALIMPUESTOSTRASLADADOS", typeof(Double));
                        dtOthers.Columns.Add("TIPOCOMPROBANTE", typeof(String));
                        dtOthers.Columns.Add("SUBTOTAL", typeof(Double));
                        dtOthers.Columns.Add("ID", typeof(Decimal));
                        for (int i = 0; i < egresosVales.Length - 1; i += 2)
                        {
                            //Funcion que agrega los vales a combustible
                            InsertRows(ref dtOthers, egresosVales[i], Convert.ToInt32(egresosVales[i]["ID"]));
                            // The second row of a pair is linked to the first row's ID, since the
                            // first row survives as the parent.
                            InsertRows(ref dtOthers, egresosVales[i + 1], Convert.ToInt32(egresosVales[i]["ID"]));
                            egresosVales[i]["TOTAL"] = Convert.ToDouble(egresosVales[i]["TOTAL"]) + Convert.ToDouble(egresosVales[i + 1]["TOTAL"]);
                            egresosVales[i]["TOTALIMPUESTOSTRASLADADOS"] = Convert.ToDouble(egresosVales[i]["TOTALIMPUESTOSTRASLADADOS"]) + Convert.ToDouble(egresosVales[i + 1]["TOTALIMPUESTOSTRASLADADOS"]);
                            egresosVales[i]["TIPOCOMPROBANTE"] = "VALES DE COMBUSTIBLE (INC. IEPS)";
                            egresosVales[i]["SUBTOTAL"] = Convert.ToDouble(egresosVales[i]["SUBTOTAL"]) + Convert.ToDouble(egresosVales[i + 1]["SUBTOTAL"]);
                            // After its totals are added into the first row, the second row is
                            // removed so only the summed parent stays in Table.
                            sourceTable.Rows.Remove(egresosVales[i + 1]);
                        }
                    }
                    sourceTable.TableName = "Table";
                    ds.Tables.Add(sourceTable);
                    if (dtOthers != null && dtOthers.Rows.Count > 0)
                    {
                        dtOthers.TableName = "Table1";
                        ds.Tables.Add(dtOthers);
                        // DataSet.Relations.Add with default arguments also adds constraints:
                        // parent IDs in Table must be unique, and every child ID must exist in
                        // Table.
                        ds.Relations.Add("EGRESOS", ds.Tables["Table"].Columns["ID"], ds.Tables["Table1"].Columns["ID"]);
                    }
                    return ds;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al crear el set de datos del reporte {0}", ex.Message));
            }
        }
        /// <summary>
        /// Writes by column position, so the order TOTAL, TOTALIMPUESTOSTRASLADADOS,
        /// TIPOCOMPROBANTE, SUBTOTAL, ID set up in BuildDatasetEgresos must not change. A null row
        /// is skipped.
        /// </summary>
        private void InsertRows(ref DataTable dt, DataRow dr, int id)
        {
            try
            {
                if (dr != null)
                {
                    DataRow drNewRow = dt.NewRow();
                    drNewRow.BeginEdit();
                    drNewRow[0] = dr["TOTAL"];
                    drNewRow[1] = dr["TOTALIMPUESTOSTRASLADADOS"];
                    drNewRow[2] = dr["TIPOCOMPROBANTE"];
                    drNewRow[3] = dr["SUBTOTAL"];
                    drNewRow[4] = id;
                    drNewRow.EndEdit();
                    dt.Rows.Add(drNewRow);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al insertar la fila del vale: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Checks sysobjects for a procedure (xtype P) with the report's name and, only when none
        /// exists, runs the embedded creation script so GetReporteEgresos has a procedure to call.
        /// </summary>
        public void VerifyStoreProcedureEgresos()
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendFormat(@"SELECT 
                    CASE WHEN 
					EXISTS(SELECT TOP 1 sysobjects.name AS SP_NAME , syscomments.text AS CODE FROM syscomments INNER JOIN sysobjects ON syscomments.id = sysobjects.id
                    WHERE sysobjects.xtype = 'P'
                    AND sysobjects.name = '{0}')", _getReporteEgresos);
                sb.AppendLine(" THEN 1 ELSE 0 END");
                // The query returns 1 or 0, which Convert.ToBoolean reads as true or false.
                if (!Convert.ToBoolean(PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sb.ToString(),ConnectionString)))
                {
                    PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(Resources.SP_REPORT_EGRESOS_EVVETRA.ToString(), ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al verificar SP: {0}", ex.Message));
            }
        }
        #endregion
    }
}

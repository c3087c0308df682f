using System;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.DataAccess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Estatus de los proyectos: corre los reportes por proyecto de los recursos del satélite (src_Reporte*Proyectos,
    /// con la base del proyecto y la de Estuder) y guarda el consolidado de todos en una tabla.
    /// </summary>
    public class CLS_EstatusProyectos_DAL
    {
        public const string TablaConsolidado = "EstatusProyectosConsolidado";

        public string ConnectionString { get; set; } = GLOBAL.CONFIG.SystemConnectionString;

        public DataTable Resumen(string EbookDB, string EstuderBD)
        {
            return SqlHelper.ExecuteDatatable(string.Format(Properties.Resources.src_ReporteGeneralProyectos, EbookDB, EstuderBD), ConnectionString);
        }

        public DataTable ResumenAud(string EbookDB)
        {
            return SqlHelper.ExecuteDatatable(string.Format(Properties.Resources.src_ReporteAuditaNETProyectos, EbookDB), ConnectionString);
        }

        public DataTable ResumenZalrevik(string EbookDB)
        {
            return SqlHelper.ExecuteDatatable(string.Format(Properties.Resources.src_ReporteZalrevikProyectos, EbookDB), ConnectionString);
        }

        public DataTable ResumenProveedores(string EbookDB)
        {
            return SqlHelper.ExecuteDatatable(string.Format(Properties.Resources.src_ReportePagosProveedoresProyectos, EbookDB), ConnectionString);
        }

        public DataTable ResumenClientes(string EbookDB)
        {
            return SqlHelper.ExecuteDatatable(string.Format(Properties.Resources.src_ReportePagosClientesProyectos, EbookDB), ConnectionString);
        }

        public DataTable ResumenCanc(string EbookDB)
        {
            return SqlHelper.ExecuteDatatable(string.Format(Properties.Resources.src_ReporteCancelacionesProyectos, EbookDB), ConnectionString);
        }

        public DataTable ResumenPolizas(string EbookDB)
        {
            return SqlHelper.ExecuteDatatable(string.Format(Properties.Resources.src_ReportePolizasProyectos, EbookDB), ConnectionString);
        }

        /// <summary>
        /// Consolidado guardado en la tabla dada.
        /// </summary>
        public DataTable ResumenConsolidado(string TableName)
        {
            DataTable dt = new DataTable(TableName);
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand("DECLARE @sql NVARCHAR(MAX) = N'SELECT * FROM ' + QUOTENAME(@tabla); EXEC sp_executesql @sql", connection))
            {
                command.Parameters.AddWithValue("@tabla", TableName ?? string.Empty);
                new SqlDataAdapter(command).Fill(dt);
            }
            return dt;
        }

        public bool existConsolidado()
        {
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            using (SqlCommand command = new SqlCommand("SELECT CASE WHEN OBJECT_ID(@tabla, 'U') IS NULL THEN 0 ELSE 1 END", connection))
            {
                command.Parameters.AddWithValue("@tabla", TablaConsolidado);
                connection.Open();
                return Convert.ToInt32(command.ExecuteScalar()) == 1;
            }
        }

        /// <summary>
        /// Copia los renglones a la tabla del consolidado.
        /// </summary>
        public void InsertBulk(ref DataTable Destino, DataTable Origen, string TableName)
        {
            using (SqlConnection connection = new SqlConnection(ConnectionString))
            {
                connection.Open();
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection))
                {
                    bulkCopy.DestinationTableName = TableName;
                    bulkCopy.BulkCopyTimeout = 0;
                    foreach (DataColumn column in Origen.Columns)
                    {
                        bulkCopy.ColumnMappings.Add(column.ColumnName, column.ColumnName);
                    }
                    bulkCopy.WriteToServer(Origen);
                }
            }
            Destino = Origen;
        }
    }
}

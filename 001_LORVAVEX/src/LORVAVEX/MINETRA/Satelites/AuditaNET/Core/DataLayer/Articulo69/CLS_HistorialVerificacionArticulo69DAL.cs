/*
 * Reads and writes verification-history records for a book whose physical table name is looked up
 * at run time, and maps each database row onto a CLS_HistorialVerificacionArticulo69Info object.
 * Every operation first asks CLS_MAESTRA for the header table name of BookName on the chosen
 * connection, and skips the database work if no name comes back. Reads build SQL text directly,
 * while inserts and updates pass a list of column/value/type triples to Functions, keyed by
 * BookName. The instance's ConnectionString comes from CONFIG when set there, and the tablename
 * field is overwritten by each call that uses it, so concurrent calls on one instance share it.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69
{
    public class CLS_HistorialVerificacionArticulo69DAL
    {
        #region Constructor
        /// <summary>
        /// Copies the system connection string only when CONFIG holds a non-empty one; otherwise
        /// ConnectionString stays null until a caller assigns it, and every method that uses it
        /// depends on that assignment.
        /// </summary>
        public CLS_HistorialVerificacionArticulo69DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }
        #endregion
        #region Properties
        private string connectionString;
        public string ConnectionString
        {
            set { this.connectionString = value; }
            get { return this.connectionString; }
        }

        /// <summary>
        /// Logical book name passed to CLS_MAESTRA to resolve the real table name and to Functions
        /// for inserts and updates.
        /// </summary>
        public const string BookName = "HistorialVerificacionArticulo69";
        /// <summary>
        /// Last table name resolved by Insert, Update, Delete, GetHistorialSucursales or
        /// GetLastHistorial; each of them resets it before use, so it carries no meaning between
        /// calls.
        /// </summary>
        private string tablename = string.Empty;

        #endregion
        #region Funciones
        /// <summary>
        /// Metodo: GetEntityObject
        /// Proposito: llenar los datos de la entidad a partir de un datarow
        /// Parametro: row - DataRow de donde se obtienen los valores de la entidad
        /// Valor de retorno: Objeto
        /// </summary>
        public CLS_HistorialVerificacionArticulo69Info GetEntityObject(System.Data.DataRow row)
        {
            try
            {
                // Properties whose column is DBNull are left at whatever value the new object
                // starts with.
                CLS_HistorialVerificacionArticulo69Info e = new CLS_HistorialVerificacionArticulo69Info();

                // Each column name must exist in the row's table, or the indexer throws and the
                // catch below rewraps the error, so a query that omits any of these columns cannot
                // be mapped.
                if (row["ID"] != DBNull.Value) { e.Id = Convert.ToInt32(row["ID"]); }
                // Three cases for the date: DBNull leaves the default, text that is empty sets
                // DateTime.MinValue, and anything else goes through Convert.ToDateTime.
                if (row["FECHA_VERIFICACION"] != DBNull.Value)
                {
                    if(!string.IsNullOrEmpty(row["FECHA_VERIFICACION"].ToString()))
                    {
                        e.FechaVerificacion = Convert.ToDateTime(row["FECHA_VERIFICACION"]);
                    }
                    else { e.FechaVerificacion = DateTime.MinValue; }
                }
                if (row["TOTAL_VERICACION"] != DBNull.Value) { e.TotalVericacion = Convert.ToInt32(row["TOTAL_VERICACION"]); }
                if (row["CANTIDAD_ENCONTRADOS"] != DBNull.Value) { e.CantidadEncontrados = Convert.ToInt32(row["CANTIDAD_ENCONTRADOS"]); }
                if (row["CANTIDAD_RFC_PROVEEDORES"] != DBNull.Value) { e.CantidadRFCProveedores = Convert.ToInt32(row["CANTIDAD_RFC_PROVEEDORES"]); }
                if (row["TOTAL_COMPROBANTES_PROVEEDORES"] != DBNull.Value) { e.TotalComprobantesProveedores = Convert.ToInt32(row["TOTAL_COMPROBANTES_PROVEEDORES"]); }
                if (row["MONTO_TOTAL_PROVEEDORES"] != DBNull.Value) { e.MontoTotalProveedores = Convert.ToDouble(row["MONTO_TOTAL_PROVEEDORES"]); }
                if (row["CANTIDAD_RFC_CLIENTES"] != DBNull.Value) { e.CantidadRFCClientes = Convert.ToInt32(row["CANTIDAD_RFC_CLIENTES"]); }
                if (row["TOTAL_COMPROBANTES_CLIENTES"] != DBNull.Value) { e.TotalComprobantesClientes = Convert.ToInt32(row["TOTAL_COMPROBANTES_CLIENTES"]); }
                if (row["MONTO_TOTAL_CLIENTES"] != DBNull.Value) { e.MontoTotalClientes = Convert.ToDouble(row["MONTO_TOTAL_CLIENTES"]); }
                if (row["TOTAL_COMPROBANTES"] != DBNull.Value) { e.TotalComprobantes = Convert.ToInt32(row["TOTAL_COMPROBANTES"]); }
                if (row["MONTO_TOTAL_FACTURAS"] != DBNull.Value) { e.MontoTotalFacturas = Convert.ToDouble(row["MONTO_TOTAL_FACTURAS"]); }                
                if (row["ARTICULO"] != DBNull.Value) { e.Articulo = row["ARTICULO"].ToString(); }
                if (row["MENSAJE"] != DBNull.Value) { e.Message = row["MENSAJE"].ToString(); }
                if (row["ACCION"] != DBNull.Value) { e.Accion = row["ACCION"].ToString(); }

                return e;
            }
            catch (Exception error)
            {
                // Callers receive a plain Exception with only the original message; the original
                // exception type and stack trace are not kept.
                throw new Exception(error.Message);
            }
        }

        /// <summary>
        /// Metodo: GetEntityObject
        /// Proposito: Obtiene la información de una entidad según su ID
        /// Parametro: id - Identificador de la entidad a obtener
        /// Valor de retorno: Objeto
        /// </summary>
        public CLS_HistorialVerificacionArticulo69Info GetEntityObject(int id)
        {
            try
            {
                CLS_HistorialVerificacionArticulo69Info result = new CLS_HistorialVerificacionArticulo69Info();
                var serviceMaestra = new CLS_MAESTRA()
                {
                    ConnectionString = this.ConnectionString
                };
                // This local shadows the tablename field, so this lookup does not change the
                // shared field.
                string tablename = serviceMaestra.GetHeaderTableName(BookName);

                // Returns null both when the table name cannot be resolved and, below, when no row
                // has this ID, so callers cannot tell the two apart.
                if (string.IsNullOrEmpty(tablename)) return null;
                // The id is an int, so formatting it into the SQL text cannot add quotes; for
                // example id 42 yields "WHERE ID = 42".
                DataTable dt = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE ID = {1}", tablename, id), this.ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    // Only the first row is mapped if more than one row shares the ID.
                    return this.GetEntityObject(dt.Rows[0]);
                }

                return null;
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
        }

        /// <summary>
        /// Metodo: Insert
        /// Proposito: Inserta en la tabla correspondiente
        /// Parametro: 
        /// Historial69Info objeto con los datos de la tabla que serán insertados
        /// Valor de retorno: Entero
        /// </summary>
        public int Insert(CLS_HistorialVerificacionArticulo69Info Historial69Info)
        {
            try
            {
                // A null argument skips all work and falls through to return 0.
                if (Historial69Info != null)
                {
                    List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();
                    // The date is sent as its default ToString text, which depends on the current
                    // culture.
                    fieldValues.Add(new CLS_FieldValues("FECHA_VERIFICACION", Historial69Info.FechaVerificacion.ToString(), FieldType.String));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_VERICACION", Historial69Info.TotalVericacion.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("CANTIDAD_ENCONTRADOS", Historial69Info.CantidadEncontrados.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("CANTIDAD_RFC_PROVEEDORES", Historial69Info.CantidadRFCProveedores.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_COMPROBANTES_PROVEEDORES", Historial69Info.TotalComprobantesProveedores.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("MONTO_TOTAL_PROVEEDORES", Historial69Info.MontoTotalProveedores.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("CANTIDAD_RFC_CLIENTES", Historial69Info.CantidadRFCClientes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_COMPROBANTES_CLIENTES", Historial69Info.TotalComprobantesClientes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("MONTO_TOTAL_CLIENTES", Historial69Info.MontoTotalClientes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_COMPROBANTES", Historial69Info.TotalComprobantes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("MONTO_TOTAL_FACTURAS", Historial69Info.MontoTotalFacturas.ToString(), FieldType.Int));
                    // Articulo, Message and Accion are called with ToString, so a null in any of
                    // them throws NullReferenceException, which is rewrapped below.
                    fieldValues.Add(new CLS_FieldValues("ARTICULO", Historial69Info.Articulo.ToString(), FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues("MENSAJE", Historial69Info.Message.ToString(), FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues("ACCION", Historial69Info.Accion.ToString(), FieldType.Text));
                    CLS_MAESTRA servMaestra = new CLS_MAESTRA()
                    {
                        ConnectionString = this.ConnectionString
                    };
                    // The resolved name is only used as a check that the book exists; InsertinBook
                    // itself receives BookName, not the table name.
                    tablename = servMaestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(tablename))
                    {
                        // The returned value is whatever Functions.InsertinBook reports.
                        return Functions.InsertinBook(BookName, fieldValues, null, ConnectionString);
                    }
                }
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
            // Reached when the argument is null or no table name was resolved; Update and Delete
            // use int.MinValue for the same situations instead.
            return 0;
        }

        /// <summary>
        /// Metodo: Update
        /// Proposito: Actualiza en la tabla correspondiente
        /// Parametro: 
        /// Historial69Info objeto con los datos de la tabla que serán Actualizados
        /// Valor de retorno: Entero
        /// </summary>
        public int Update(CLS_HistorialVerificacionArticulo69Info Historial69Info)
        {
            try
            {
                if (Historial69Info != null)
                {
                    List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();
                    // Sends the same fourteen columns, types and conversions as Insert, so a
                    // change to one list needs the same change in the other.
                    fieldValues.Add(new CLS_FieldValues("FECHA_VERIFICACION", Historial69Info.FechaVerificacion.ToString(), FieldType.String));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_VERICACION", Historial69Info.TotalVericacion.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("CANTIDAD_ENCONTRADOS", Historial69Info.CantidadEncontrados.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("CANTIDAD_RFC_PROVEEDORES", Historial69Info.CantidadRFCProveedores.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_COMPROBANTES_PROVEEDORES", Historial69Info.TotalComprobantesProveedores.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("MONTO_TOTAL_PROVEEDORES", Historial69Info.MontoTotalProveedores.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("CANTIDAD_RFC_CLIENTES", Historial69Info.CantidadRFCClientes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_COMPROBANTES_CLIENTES", Historial69Info.TotalComprobantesClientes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("MONTO_TOTAL_CLIENTES", Historial69Info.MontoTotalClientes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("TOTAL_COMPROBANTES", Historial69Info.TotalComprobantes.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("MONTO_TOTAL_FACTURAS", Historial69Info.MontoTotalFacturas.ToString(), FieldType.Int));
                    fieldValues.Add(new CLS_FieldValues("ARTICULO", Historial69Info.Articulo.ToString(), FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues("MENSAJE", Historial69Info.Message.ToString(), FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues("ACCION", Historial69Info.Accion.ToString(), FieldType.Text));
                    CLS_MAESTRA servMaestra = new CLS_MAESTRA()
                    {
                        ConnectionString = this.ConnectionString
                    };
                    tablename = servMaestra.GetHeaderTableName(BookName);

                    if (!string.IsNullOrEmpty(tablename))
                    {
                        // The row to update is chosen by Historial69Info.Id, which must already be
                        // set, for example by GetEntityObject.
                        return Functions.UpdateinBook(BookName, fieldValues, null, Historial69Info.Id, ConnectionString);
                    }
                }
                // int.MinValue marks a null argument or an unresolved table name, distinct from
                // any count the update call may return.
                return int.MinValue;
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
        }

        /// <summary>
        /// Metodo: Delete
        /// Proposito: Elimina de la tabla correspondiente
        /// Parametro: 
        /// id entero con el identificador unico de registro
        /// Valor de retorno: Entero
        /// </summary>
        public int Delete(int id)
        {
            try
            {
                CLS_MAESTRA servMaestra = new CLS_MAESTRA()
                {
                    ConnectionString = this.ConnectionString
                };
                tablename = servMaestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(tablename))
                {
                    // The DELETE runs through ExecuteScalar, and its result is passed to
                    // Convert.ToInt32, so the returned number depends on what
                    // SqlHelper.ExecuteScalar yields for a statement that selects nothing.
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("DELETE FROM {0} WHERE ID = {1}", tablename, id), ConnectionString));
                }
                // int.MinValue signals that no table name was resolved and nothing was deleted.
                return int.MinValue;
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
        }

        /// <summary>
        /// Uses the ConexionSucursales argument for both the table lookup and the query, not this
        /// instance's ConnectionString, so it can read history from another database.
        /// </summary>
        public DataTable GetHistorialSucursales(string ConexionSucursales, string Empresa, string Division,string articulo)
        {
            // Returned unchanged, with no columns and no rows, when the table name cannot be
            // resolved.
            DataTable dtArticulos = new DataTable();
            StringBuilder sql = new StringBuilder();

            try
            {
                CLS_MAESTRA _MAESTRA = new CLS_MAESTRA() { ConnectionString = ConexionSucursales };
                tablename = _MAESTRA.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(tablename))
                {
                    // Groups rows by MENSAJE and ACCION and keeps the latest verification date of
                    // each pair; for example two rows with the same message and action dated on
                    // two days yield one row carrying the later date.
                    sql.AppendLine("SELECT MAX(FECHA_VERIFICACION) [FECHA_VERIFICACION], [MENSAJE], [ACCION]");
                    // Empresa and Division are added as constant text columns on every row so
                    // results from several branches can be told apart after merging; single quotes
                    // are doubled, so A'B becomes 'A''B', and null becomes an empty string.
                    sql.AppendLine(string.Format(", '{0}' [EMPRESA], '{1}' [DIVISION]", (Empresa ?? string.Empty).Replace("'", "''"), (Division ?? string.Empty).Replace("'", "''")));
                    sql.AppendLine(string.Format("FROM {0}", tablename));
                    // Filters by the articulo text, escaped the same way as Empresa and Division.
                    sql.AppendLine(string.Format(" WHERE [ARTICULO]='{0}' group by [MENSAJE], [ACCION]", (articulo ?? string.Empty).Replace("'", "''")));

                    // The local is reassigned only so the same table is returned; it has no effect
                    // after the method returns.
                    return dtArticulos = SqlHelper.ExecuteDatatable(sql.ToString(), ConexionSucursales);
                }
                else
                {
                    return dtArticulos;
                }
            }
            catch (Exception ext)
            {
                throw new Exception(ext.Message);
            }
        }

        public CLS_HistorialVerificacionArticulo69Info GetLastHistorial(string ArticleType) 
        {
            try 
            {
                DataTable dtAux = new DataTable();
                StringBuilder sql = new StringBuilder();

                // Null or empty ArticleType returns null before any database access, the same
                // result as finding no history.
                if (string.IsNullOrEmpty(ArticleType))
                {
                    return null;
                }

                CLS_MAESTRA servMaestra = new CLS_MAESTRA()
                {
                    ConnectionString = this.ConnectionString
                };
                tablename = servMaestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(tablename)) 
                {
                    // TOP 1 with ORDER BY FECHA_VERIFICACION DESC picks the newest record for this
                    // article; ties on the date leave the choice to the database.
                    sql.AppendLine(string.Format("SELECT TOP 1 * FROM {0} WHERE ARTICULO = '{1}' ORDER BY FECHA_VERIFICACION DESC", tablename, ArticleType.Replace("'", "''")));
                    dtAux = SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString);

                    if (dtAux != null && dtAux.Rows.Count > 0) 
                    {
                        // Maps through the DataRow overload, so all columns listed in
                        // GetEntityObject must be present, which SELECT * provides.
                        return GetEntityObject(dtAux.Rows[0]);
                    }
                }

                return null;
            }
            catch (Exception error)
            {
                // Unlike the other methods, the original message is prefixed with context about
                // checking the last verification before scheduling an automatic process per
                // article.
                throw new Exception(String.Format("Error al obtener la ultima verificación para verificar si se debe programar un proceso automático por artículo: {0}", error.Message));
            }
        }
        #endregion
    }
}

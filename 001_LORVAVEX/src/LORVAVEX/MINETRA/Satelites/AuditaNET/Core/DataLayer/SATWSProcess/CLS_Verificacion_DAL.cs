/*
 * Stores and loads verification records of the book SATWSVerificacion as one header row plus one
 * detail row per package, using the shared book helpers and SqlHelper. The constructor resolves
 * the connection string and both table names once, and only when the system connection string is
 * set. Insert and Update turn a CLS_VerificacionInfo into field lists for Functions. The readers
 * query the header table by NUM_DOC or by a caller filter, map the first row, then load its
 * packages from the detail table. Public methods rethrow failures as a new Exception that keeps
 * only the original message, prefixed with a method label.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Data access for one book: the header holds the request fields and the detail holds one
    /// IdPaquete per package, both keyed by NUM_DOC.
    /// </summary>
    internal class CLS_Verificacion_DAL
    {
        /// <summary>
        /// Key passed to CLS_MAESTRA to resolve table names, and to Functions to locate the book on
        /// insert and update.
        /// </summary>
        public const string BookName = "SATWSVerificacion";
        /// <summary>
        /// Stays null when the constructor skips setup because no system connection string is
        /// configured.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Resolved from BookName in the constructor; while null or empty, the header readers
        /// throw.
        /// </summary>
        private string HeaderTableName;
        /// <summary>
        /// While null or empty, GetDetails returns null, so loaded records carry no packages.
        /// </summary>
        private string DetailTableName;

        public string ConnectionString { get; set; }

        /// <summary>
        /// ConnectionString, MaestraDAL and both table names are set together or not at all, so an
        /// empty CONFIG.SystemConnectionString leaves every one of them null.
        /// </summary>
        public CLS_Verificacion_DAL()
        {
            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
                MaestraDAL = new CLS_MAESTRA();
                HeaderTableName = MaestraDAL.GetHeaderTableName(BookName);
                DetailTableName = MaestraDAL.GetDetailTableName(BookName);
            }
        }

        /// <summary>
        /// Returns whatever int Functions.InsertinBook returns for the new record. NumeroCFDIs and
        /// EstatusAuditaNET are sent as their ToString text, tagged Decimal.
        /// </summary>
        public int Insert(CLS_VerificacionInfo VerificacionInfo)
        {
            try
            {
                if (VerificacionInfo != null)
                {
                    List<CLS_FieldValues> headerFieldValues = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("IdSolicitud", VerificacionInfo.IdSolicitud, ModEnums.FieldType.Text),
                        new CLS_FieldValues("RFCSolicitante", VerificacionInfo.RFCSolicitante, ModEnums.FieldType.Text),
                        new CLS_FieldValues("IdsPaquete", VerificacionInfo.IdsPaquete, ModEnums.FieldType.Text),
                        new CLS_FieldValues("NumeroCFDIs", VerificacionInfo.NumeroCFDIs.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("EstadoSolicitud", VerificacionInfo.EstadoSolicitud, ModEnums.FieldType.Text),
                        new CLS_FieldValues("CodigoEstadoSolicitud", VerificacionInfo.CodigoEstadoSolicitud, ModEnums.FieldType.Text),
                        new CLS_FieldValues("CodEstatus", VerificacionInfo.CodEstatus, ModEnums.FieldType.Text),
                        new CLS_FieldValues("Mensaje", VerificacionInfo.Mensaje, ModEnums.FieldType.Text),
                        new CLS_FieldValues("EstatusAuditaNET", VerificacionInfo.EstatusAuditaNET.ToString(), ModEnums.FieldType.Decimal)
                    };
                    // One inner list per package, each holding a single IdPaquete field.
                    List<List<CLS_FieldValues>> detailFieldValues = new List<List<CLS_FieldValues>>();
                    if (VerificacionInfo.Paquetes != null)
                    {
                        foreach (var paq in VerificacionInfo.Paquetes)
                        {
                            List<CLS_FieldValues> recordFields = new List<CLS_FieldValues>
                            {
                                new CLS_FieldValues("IdPaquete", paq.IdPaquete, ModEnums.FieldType.Text)
                            };

                            detailFieldValues.Add(recordFields);
                        }
                    }
                    else
                    {
                        // A null Paquetes sends null details, while an empty Paquetes sends an
                        // empty list; the two are handed to the helper as different values.
                        detailFieldValues = null;
                    }

                    return Functions.InsertinBook(BookName, headerFieldValues, detailFieldValues, ConnectionString);
                }
                else
                {
                    // The null check throws inside the try, so the caller sees this text prefixed
                    // with "Insert: ".
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                // The new exception has no inner exception, so only the message survives.
                throw new Exception(string.Format("Insert: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the same header and detail lists as Insert, except that EstatusAuditaNET is
        /// tagged Text here rather than Decimal. VerificacionInfo.Id selects the record to change.
        /// </summary>
        public int Update(CLS_VerificacionInfo VerificacionInfo)
        {
            try
            {
                if (VerificacionInfo != null)
                {
                    List<CLS_FieldValues> headerFieldValues = new List<CLS_FieldValues>
                    {
                        new CLS_FieldValues("IdSolicitud", VerificacionInfo.IdSolicitud, ModEnums.FieldType.Text),
                        new CLS_FieldValues("RFCSolicitante", VerificacionInfo.RFCSolicitante, ModEnums.FieldType.Text),
                        new CLS_FieldValues("IdsPaquete", VerificacionInfo.IdsPaquete, ModEnums.FieldType.Text),
                        new CLS_FieldValues("NumeroCFDIs", VerificacionInfo.NumeroCFDIs.ToString(), ModEnums.FieldType.Decimal),
                        new CLS_FieldValues("EstadoSolicitud", VerificacionInfo.EstadoSolicitud, ModEnums.FieldType.Text),
                        new CLS_FieldValues("CodigoEstadoSolicitud", VerificacionInfo.CodigoEstadoSolicitud, ModEnums.FieldType.Text),
                        new CLS_FieldValues("CodEstatus", VerificacionInfo.CodEstatus, ModEnums.FieldType.Text),
                        new CLS_FieldValues("Mensaje", VerificacionInfo.Mensaje, ModEnums.FieldType.Text),
                        new CLS_FieldValues("EstatusAuditaNET", VerificacionInfo.EstatusAuditaNET.ToString(), ModEnums.FieldType.Text)
                    };
                    List<List<CLS_FieldValues>> detailFieldValues = new List<List<CLS_FieldValues>>();
                    if (VerificacionInfo.Paquetes != null)
                    {
                        foreach (var paq in VerificacionInfo.Paquetes)
                        {
                            var recordFields = new List<CLS_FieldValues>
                            {
                                new CLS_FieldValues("IdPaquete", paq.IdPaquete, ModEnums.FieldType.Text)
                            };

                            detailFieldValues.Add(recordFields);
                        }
                    }
                    else
                    {
                        detailFieldValues = null;
                    }

                    // Id is the NUM_DOC that GetEntityObject puts on loaded records, so a record
                    // read from the book can be updated directly.
                    return Functions.UpdateinBook(BookName, headerFieldValues, detailFieldValues, VerificacionInfo.Id, ConnectionString);
                }
                else
                {
                    throw new Exception("No se recibio parametro para agregar.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Update: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Loads one record by its NUM_DOC, or returns null when no header row matches.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObject(Int64 Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // For a header table H and Id 42 this builds "SELECT * FROM H WHERE
                    // NUM_DOC=42"; only the first returned row is used.
                    string query = string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", HeaderTableName, Id);
                    DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                    return null;
                }
                else
                {
                    // Raised when the constructor could not resolve the header table, including
                    // when no connection string was configured.
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Maps a header row to an entity and then loads its packages. DataRow returns DBNull.Value
        /// rather than null for a database NULL, so each check lets it through. A NULL text column
        /// becomes an empty string, and a NULL in NUM_DOC, NumeroCFDIs or EstatusAuditaNET reaches
        /// int.Parse as an empty string and throws. A column absent from the row throws as well.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObject(DataRow Row)
        {
            try
            {
                if (Row != null)
                {
                    CLS_VerificacionInfo Verificacion = new CLS_VerificacionInfo();
                    // NUM_DOC is parsed as int, so a value above int.MaxValue throws here.
                    if (Row["NUM_DOC"] != null) { Verificacion.Id = int.Parse(Row["NUM_DOC"].ToString()); }
                    if (Row["IdSolicitud"] != null) { Verificacion.IdSolicitud = Row["IdSolicitud"].ToString(); }
                    if (Row["RFCSolicitante"] != null) { Verificacion.RFCSolicitante = Row["RFCSolicitante"].ToString(); }
                    if (Row["IdsPaquete"] != null) { Verificacion.IdsPaquete = Row["IdsPaquete"].ToString(); }
                    if (Row["NumeroCFDIs"] != null) { Verificacion.NumeroCFDIs = int.Parse(Row["NumeroCFDIs"].ToString()); }
                    if (Row["EstadoSolicitud"] != null) { Verificacion.EstadoSolicitud = Row["EstadoSolicitud"].ToString(); }
                    if (Row["CodigoEstadoSolicitud"] != null) { Verificacion.CodigoEstadoSolicitud = Row["CodigoEstadoSolicitud"].ToString(); }
                    if (Row["CodEstatus"] != null) { Verificacion.CodEstatus = Row["CodEstatus"].ToString(); }
                    if (Row["Mensaje"] != null) { Verificacion.Mensaje = Row["Mensaje"].ToString(); }
                    if (Row["EstatusAuditaNET"] != null) { Verificacion.EstatusAuditaNET = int.Parse(Row["EstatusAuditaNET"].ToString()); }

                    // Packages are queried only for a positive Id, which costs a second database
                    // query per loaded record. Otherwise Paquetes keeps the default of
                    // CLS_VerificacionInfo.
                    if (Verificacion.Id > 0)
                    {
                        Verificacion.Paquetes = GetDetails(Verificacion.Id);
                    }

                    return Verificacion;
                }
                else
                {
                    throw new Exception("No se recibio renglon para iniciar objecto");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns null, not an empty list, both when the detail table name is missing and when no
        /// detail rows exist. Callers must therefore handle a null Paquetes.
        /// </summary>
        private List<CLS_PaqueteInfo> GetDetails(Int64 Id)
        {
            try
            {
                if (!string.IsNullOrEmpty(DetailTableName))
                {
                    // Uses the same NUM_DOC key as the header, so every detail row of one document
                    // is returned in the order the query yields them.
                    string query = string.Format("SELECT * FROM {0} WHERE NUM_DOC={1}", DetailTableName, Id);
                    DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        List<CLS_PaqueteInfo> Paquete = new List<CLS_PaqueteInfo>();
                        foreach (DataRow rw in dt.Rows)
                            Paquete.Add(GetDetailObject(rw));
                        return Paquete;
                    }
                    return null;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// A NULL IdPaquete becomes an empty string instead of failing. The row must still contain
        /// an IdPaquete column.
        /// </summary>
        private CLS_PaqueteInfo GetDetailObject(DataRow rw)
        {
            try
            {
                CLS_PaqueteInfo Recepcion = new CLS_PaqueteInfo()
                {
                    IdPaquete = rw["IdPaquete"] != DBNull.Value ? rw["IdPaquete"].ToString() : string.Empty
                };
                return Recepcion;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// filter is a raw SQL condition inserted verbatim after the WHERE clause. An empty filter
        /// returns null before any query runs, and when several rows match, only the first is
        /// mapped.
        /// </summary>
        public CLS_VerificacionInfo GetEntityObjectByFilter(string filter)
        {
            try
            {
                if (string.IsNullOrEmpty(filter)) return null;
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // With table H and filter "IdSolicitud='abc'" this builds "SELECT * FROM H
                    // WHERE NUM_DOC>0 AND IdSolicitud='abc'".
                    string query = string.Format("SELECT * FROM {0} WHERE NUM_DOC>0 AND {1}", HeaderTableName, filter);
                    DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                    return null;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjects: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Widens the header column IdsPaquete to NVARCHAR(4000) when its reported maximum length
        /// is below 4000. Any exception is swallowed, so a failure leaves the column as it was and
        /// the caller is not told.
        /// </summary>
        public void AlterFieldsBySQL()
        {
            try
            {
                // The size check and the ALTER run as one T-SQL batch. If no matching column is
                // found, the subquery yields NULL, the comparison is not true, and nothing is
                // altered.
                string query = string.Format("if ((select top 1 CHARACTER_MAXIMUM_LENGTH from INFORMATION_SCHEMA.COLUMNS where (table_name = '{0}')and(column_name = '{1}')) < 4000) BEGIN ALTER TABLE {0} ALTER COLUMN {1} NVARCHAR(4000) END", HeaderTableName, "IdsPaquete");
                SqlHelper.ExecuteNonQuery(query, ConnectionString);
            }
            catch (Exception)
            {
            }
        }
    }
}

/*
 * Reads and writes download-log rows in a table whose real name is looked up by the book key
 * RegistroDescargadosSAT, and runs a few report queries and stored procedures. Each query method
 * first resolves the table name through a fresh CLS_MAESTRA built with this instance's
 * ConnectionString, then builds the SQL text and maps each returned DataRow through
 * GetEntityObject(DataRow). FechaExists builds on GetEntityObjectByFecha, and Insert and Update
 * pass one shared column list to the eBOOK book functions. When the table name cannot be resolved,
 * lookups return null and writes return int.MinValue. Most catch blocks rethrow a plain Exception
 * that carries only the original message.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using eBOOK = LORVAVEX.MINETRA.CoreFoundation.eBOOK;
using Global = LORVAVEX.PROCNASA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_RegistroComprobantesDescargados_DAL
    {
        /// <summary>
        /// Only GetCancelledResults uses this; its BookName picks the table the cancellation query
        /// reads.
        /// </summary>
        private CLS_gMaestraSAT_DAL _cLS_gMaestraSAT_DAL;
        /// <summary>
        /// Shared resolver used only by GetCancelledResults; the other methods build their own
        /// CLS_MAESTRA with ConnectionString each time.
        /// </summary>
        private CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA _maestra = null;
        /// <summary>
        /// Stays null unless the global system connection string is non-empty or a caller sets
        /// ConnectionString.
        /// </summary>
        private string _connectionString = null;

        /// <summary>
        /// Book key used both to look up the physical table name and as the book argument to
        /// InsertinBook and UpdateinBook.
        /// </summary>
        public const string BookName = "RegistroDescargadosSAT";
        #region [Constructors]

        public CLS_RegistroComprobantesDescargados_DAL()
        {
            // The global connection string is copied only when non-empty, so an empty setting
            // leaves ConnectionString null until a caller assigns it.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            if (_cLS_gMaestraSAT_DAL == null) _cLS_gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
            if (_maestra == null) _maestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
        }
        #endregion

        #region [Properties]

        public string ConnectionString
        {
            get { return _connectionString; }
            set { _connectionString = value; }
        }
        #endregion

        #region [Global Methods]
        /// <summary>
        /// Maps one row to an entity, setting only the properties whose column is not DBNull; the
        /// others keep their defaults. Any conversion error comes back as a new Exception holding
        /// only the message.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObject(DataRow row)
        {
            CLS_RegistroComprobantesDescargados info = new CLS_RegistroComprobantesDescargados();

            try
            {
                #region Parametes
                if (row[ModEnums.Fields.Id] != DBNull.Value) info.Id = Convert.ToInt32(row[ModEnums.Fields.Id]);
                if (row[ModEnums.Fields.Año] != DBNull.Value) info.Año = Convert.ToInt32(row[ModEnums.Fields.Año]);
                if (row[ModEnums.Fields.Mes] != DBNull.Value) info.Mes = Convert.ToInt32(row[ModEnums.Fields.Mes]);
                if (row[ModEnums.Fields.Dia] != DBNull.Value) info.Dia = Convert.ToInt32(row[ModEnums.Fields.Dia]);
                if (row[ModEnums.Fields.TotalComprobantes] != DBNull.Value) info.TotalComprobantes = Convert.ToInt32(row[ModEnums.Fields.TotalComprobantes]);
                // Only the value 1 counts as downloaded; 0, 2 or -1 all give false.
                if (row[ModEnums.Fields.Descargado] != DBNull.Value) info.Descargado = Convert.ToInt32(row[ModEnums.Fields.Descargado]) == 1;
                // A non-null but empty date value becomes DateTime.MinValue, which Insert and
                // Update turn back into an empty string, so the empty state survives a round trip.
                if (row[ModEnums.Fields.FechaUltimoComprobante] != DBNull.Value) { if (!string.IsNullOrEmpty(row[ModEnums.Fields.FechaUltimoComprobante].ToString())) info.FechaUltimoComprobante = Convert.ToDateTime(row[ModEnums.Fields.FechaUltimoComprobante]); else info.FechaUltimoComprobante = DateTime.MinValue; }
                if (row[ModEnums.Fields.SerieFolio] != DBNull.Value) info.SerieFolio = row[ModEnums.Fields.SerieFolio].ToString();
                if (row[ModEnums.Fields.TipoComprobante] != DBNull.Value) info.TipoComprobante = row[ModEnums.Fields.TipoComprobante].ToString();


                return info;
                #endregion
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns null both when the table name cannot be resolved and when no row has this Id.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObject(int id)
        {
            CLS_RegistroComprobantesDescargados info = new CLS_RegistroComprobantesDescargados();

            try
            {
                string bookName = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(bookName))
                {
                    #region BuildQuery
                    // The id is an int, so the formatted text is always a plain number; the table
                    // name comes from the lookup above.
                    string query = string.Format("Select Top 1 * From {0} Where [Id] = {1}", bookName, id);
                    #endregion
                    DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                    return null;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns every row for the given year and month, or null rather than an empty list when
        /// none match.
        /// </summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByMesAño(int mes, int año)
        {
            try
            {
                string bookName = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                #region BuildQuery
                // Only placeholders 0 and 2 to 5 appear in the format, so the Id field name passed
                // as argument 1 is not used in the SQL.
                string query = string.Format("Select * From {0} Where [{2}] = {3} and [{4}] = {5}", bookName, ModEnums.Fields.Id, ModEnums.Fields.Año, año, ModEnums.Fields.Mes, mes);
                #endregion
                DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    List<CLS_RegistroComprobantesDescargados> list = new List<CLS_RegistroComprobantesDescargados>();
                    foreach (DataRow row in dt.Rows)
                    {
                        list.Add(GetEntityObject(row));
                    }
                    return list;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Filters rows whose stored year, month and day fall in the inclusive range [fhaInicio,
        /// fhaFin]; emitidos is compared with the Descargado column and recibidos with
        /// TipoComprobante. Returns null when no row matches.
        /// </summary>
        public List<CLS_RegistroComprobantesDescargados> GetEntityObjectsByFechaInicioYFin(DateTime fhaInicio, DateTime fhaFin, string emitidos, string recibidos)
        {
            try
            {
                string bookName = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);

                #region BuildQuery
                // The row date is built as Año*10000 + Mes*100 + Dia, for example 2023, 5, 7
                // giving 20230507, then read with style 112 (yyyymmdd). The bounds are read with
                // style 103 (dd/mm/yyyy), so FORMATS.DATE must produce day/month/year text.
                // emitidos goes through int.Parse, so non-numeric text throws before the query
                // runs, and single quotes in recibidos are doubled.
                string query = string.Format("Select * From {0} Where CONVERT(DATE, CAST([{1}] * 10000 + [{6}] * 100 + [{7}] AS CHAR(8)), 112) BETWEEN CONVERT(DATE,'{2}' , 103) and CONVERT(DATE,'{3}' , 103) and Descargado = {4} and TipoComprobante = '{5}';", bookName, ModEnums.Fields.Año, fhaInicio.ToString(PROCNASA.GLOBAL.FORMATS.DATE), fhaFin.ToString(PROCNASA.GLOBAL.FORMATS.DATE), int.Parse(emitidos, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture), recibidos == null ? recibidos : recibidos.Replace("'", "''"), ModEnums.Fields.Mes, ModEnums.Fields.Dia);
                #endregion
                DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    List<CLS_RegistroComprobantesDescargados> list = new List<CLS_RegistroComprobantesDescargados>();
                    foreach (DataRow row in dt.Rows)
                    {
                        list.Add(GetEntityObject(row));
                    }
                    return list;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Finds the first row for one calendar day and receipt type, or returns null. A null
        /// tipoComprobante throws on Trim and is rethrown as a plain Exception.
        /// </summary>
        public CLS_RegistroComprobantesDescargados GetEntityObjectByFecha(int dia, int mes, int año, string tipoComprobante)
        {
            try
            {
                string bookName = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                #region BuildQuery
                // The receipt type is trimmed and has its single quotes doubled before being
                // placed inside the quoted literal.
                string query = string.Format("Select Top 1 * From {0} Where [{2}] = {3} and [{4}] = {5} and [{6}] = {7} and [{8}] = '{9}'", bookName, ModEnums.Fields.Id, ModEnums.Fields.Año, año, ModEnums.Fields.Mes, mes, ModEnums.Fields.Dia, dia, ModEnums.Fields.TipoComprobante, tipoComprobante.Trim().Replace("'", "''"));
                #endregion
                DataTable dt = SqlHelper.ExecuteDatatable(query, ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    return GetEntityObject(dt.Rows[0]);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Existence depends on the same day and type lookup, so it runs one query and throws the
        /// same errors as GetEntityObjectByFecha.
        /// </summary>
        public bool FechaExists(int dia, int mes, int año, string tipoComprobante)
        {
            CLS_RegistroComprobantesDescargados findObj = GetEntityObjectByFecha(dia, mes, año, tipoComprobante);

            // A matched row whose Id is missing or not positive still counts as absent, because Id
            // keeps its default when the column is DBNull.
            return findObj != null && findObj.Id > 0;
        }

        #endregion

        #region [Global Methods]
        /// <summary>
        /// Builds the full column list from info and hands it to InsertinBook, returning that
        /// call's result. It returns int.MinValue when info is null or the book's table name cannot
        /// be resolved.
        /// </summary>
        public int Insert(CLS_RegistroComprobantesDescargados info)
        {
            List<CLS_FieldValues> _columns = null;

            try
            {
                if (info != null)
                {
                    #region Method variables
                    _columns = new List<CLS_FieldValues>();
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Año, info.Año.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Descargado, (info.Descargado ? 1 : 0).ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Dia, info.Dia.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    // An unset date (DateTime.MinValue) is sent as an empty string, not as the
                    // minimum date.
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.FechaUltimoComprobante, info.FechaUltimoComprobante > DateTime.MinValue ? info.FechaUltimoComprobante.ToString() : string.Empty, eBOOK.DataLayer.ModEnums.FieldType.fecha));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Mes, info.Mes.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.SerieFolio, info.SerieFolio, eBOOK.DataLayer.ModEnums.FieldType.caracter));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.TotalComprobantes, info.TotalComprobantes.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.TipoComprobante, info.TipoComprobante, eBOOK.DataLayer.ModEnums.FieldType.caracter));
                    #endregion
                    #region Transaction Data
                    // The table name is resolved only as a guard; InsertinBook receives the book
                    // key, not the resolved name.
                    if (!string.IsNullOrEmpty(new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName)))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, _columns, null, ConnectionString);
                    }
                    else return int.MinValue;
                    #endregion Transaction Data
                }
                else return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }


        /// <summary>
        /// Sends the same eight columns as Insert, with info.Id as the row key, and returns
        /// UpdateinBook's result or int.MinValue under the same conditions as Insert.
        /// </summary>
        public int Update(CLS_RegistroComprobantesDescargados info)
        {
            List<CLS_FieldValues> _columns = null;

            try
            {
                if (info != null)
                {
                    #region Method variables
                    _columns = new List<CLS_FieldValues>();
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Año, info.Año.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Descargado, (info.Descargado ? 1 : 0).ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Dia, info.Dia.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.FechaUltimoComprobante, info.FechaUltimoComprobante > DateTime.MinValue ? info.FechaUltimoComprobante.ToString() : string.Empty, eBOOK.DataLayer.ModEnums.FieldType.fecha));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.Mes, info.Mes.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.SerieFolio, info.SerieFolio, eBOOK.DataLayer.ModEnums.FieldType.caracter));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.TotalComprobantes, info.TotalComprobantes.ToString(), eBOOK.DataLayer.ModEnums.FieldType.numerico));
                    _columns.Add(new CLS_FieldValues(ModEnums.Fields.TipoComprobante, info.TipoComprobante, eBOOK.DataLayer.ModEnums.FieldType.caracter));
                    #endregion
                    #region Transaction Data
                    if (!string.IsNullOrEmpty(new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName)))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, _columns, null, info.Id, ConnectionString);
                    }
                    else return int.MinValue;
                    #endregion Transaction Data
                }
                else return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Returns int.MinValue when the table name cannot be resolved; otherwise it returns
        /// whatever the DELETE's ExecuteScalar yields, converted to int.
        /// </summary>
        public int Delete(int id)
        {
            try
            {
                string bookName = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(bookName))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format("Delete From {0} Where [Id] = {1}" , bookName, id), ConnectionString));
                }
                else return int.MinValue;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
        #region [Imported Doc SAT]
        /// <summary>
        /// The configured ImportedDocSATBookName only gates the call: when it is empty the method
        /// returns null, and otherwise the stored procedure runs with the session id. The name
        /// itself is not passed.
        /// </summary>
        public DataTable GetImportedResults(int SessionId)
        {
            string bookName = Global.CONFIG.ImportedDocSATBookName;

            DataTable dt = new DataTable();

            try
            {
                if (!string.IsNullOrEmpty(bookName))
                {
                    return SqlHelper.ExecuteDatatable(string.Format("Exec SP_ReportImportedDocSAT {0} ", SessionId), ConnectionString, 900);
                }
                return null;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Lists SAT master records issued between the two dates, left-joined to Timbrados by UUID,
        /// and optionally narrowed to the given UUIDs.
        /// </summary>
        public DataTable GetCancelledResults(DateTime StartDate, DateTime EndDate, string UUIDs)
        {
            try
            {
                string bookName = _maestra.GetHeaderTableName(_cLS_gMaestraSAT_DAL.BookName);
                // UUIDs is inserted as-is inside IN ( ), so the caller must pass a comma-separated
                // list of already-quoted literals.
                string uids = string.IsNullOrEmpty(UUIDs) ? String.Empty : string.Format("and D.[{0}] in ({1})", "UUID", UUIDs);
                // The dates are written as year-month-day without zero padding, for example
                // 2024-3-5.
                string date_start = string.Format("'{0}-{1}-{2}'", StartDate.Year, StartDate.Month,StartDate.Day);
                string date_end = string.Format("'{0}-{1}-{2}'", EndDate.Year, EndDate.Month, EndDate.Day);
                // The stored GUID is read as 32 characters without hyphens and regrouped
                // 8-4-4-4-12 (positions 1, 9, 13, 17, 21) to match the hyphenated UUID in
                // Timbrados.
                string query = string.Format("Select GUID, RFC, FechaEmision, [Status], Total, Emisor_RFC, Emisor_Nombre, Receptor_RFC, Receptor_Nombre From {0} G Left Join [Timbrados] D on D.[UUID] = Substring(G.GUID,1,8) + '-' + Substring(G.GUID,9,4) + '-' + Substring(G.GUID,13,4) + '-' + Substring(G.GUID,17,4) + '-' + Substring(G.GUID,21,12) Where G.FechaEmision BETWEEN {1} and {2}  {3}", bookName, date_start, date_end, uids);
                
                return SqlHelper.ExecuteDatatable(query , ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error al obtener las cancelaciones de SAT {0}", ex.Message));
            }

        }

        /// <summary>
        /// Runs the drop-tables procedure for the same SessionId that GetImportedResults and
        /// GetReportResults use.
        /// </summary>
        public void DisposeTables(int SessionId)
        {
            try
            {
                SqlHelper.ExecuteNonQuery(string.Format("Exec SP_ReportImportedDocSAT_DropTables {0}" , SessionId), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Returns the session's result report straight from the stored procedure; the local dt is
        /// never returned.
        /// </summary>
        public DataTable GetReportResults(int SessionId)
        {
            DataTable dt = new DataTable();

            try
            {
                return SqlHelper.ExecuteDatatable(string.Format("Exec SP_ReportImportedDocSAT_ResultReport {0}", SessionId), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion
    }
}

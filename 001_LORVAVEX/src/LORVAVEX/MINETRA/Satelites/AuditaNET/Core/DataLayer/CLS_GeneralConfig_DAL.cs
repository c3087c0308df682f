/*
 * Loads, checks, inserts, updates and deletes a single configuration row of folder paths, on/off
 * switches, enum-coded modes and small integers, and maps it to and from a CLS_GeneralConfig_Info
 * entity. GetGeneralConfigInfo selects the row whose ID is 1 and hands it to
 * RowToGeneralConfigInfo, which converts each column to a typed property and falls back to a
 * default when the column is a database null. Insert and Update go the other way: they flatten the
 * entity into a list of CLS_FieldValues that the shared book functions write.
 * IsGeneralConfigEmpty, Delete, Insert and Update first ask CLS_MAESTRA for the book's header
 * table name and skip the database work when that name is empty. Column names come from nameof on
 * GECAGeneralConfig members, so a column is found only when its name matches that member name
 * exactly.
 */
using System;
using System.Data;
using System.Collections.Generic;


using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;


using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.PROCNASA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Keeps only two pieces of state: the connection string used by most methods, and the header
    /// table name that the last lookup returned.
    /// </summary>
    public class CLS_GeneralConfig_DAL
    { 
        /// <summary>
        /// Used in two ways: as the book name passed to CLS_MAESTRA and Functions, and directly as
        /// a table name in the SQL of GetGeneralConfigInfo and UpdateFieldVisualizarResumen.
        /// </summary>
        public const string BookName = "SATBrowserConfig";
        private string m_ConnectionString;

        /// <summary>
        /// Overwritten by every call to IsGeneralConfigEmpty, Delete, Insert or Update. It is read
        /// only inside the same method that set it, so its value between calls carries no meaning.
        /// </summary>
        private string sHeaderTableName = string.Empty;

        /// <summary>
        /// Copies the system connection string only when it is non-empty. Otherwise
        /// ConnectionString stays null, and callers must set it before calling any method that
        /// relies on this.ConnectionString.
        /// </summary>
        public CLS_GeneralConfig_DAL()
        {
            if (!String.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
        }

        #region General Methods

        /// <summary>
        /// Feeds CLS_MAESTRA's header-table lookup and the SqlHelper and Functions calls.
        /// GetGeneralConfigInfo does not use it and reads CONFIG.SystemConnectionString directly.
        /// </summary>
        public string ConnectionString
        {
            get { return m_ConnectionString; }
            set { m_ConnectionString = value; }
        }

        /// <summary>
        /// Reads the configuration row from the table named by BookName, using the global system
        /// connection string and not this instance's ConnectionString. In the format string,
        /// placeholder 1 takes the table and placeholder 0 takes the ID column, which gives a query
        /// of the form SELECT * FROM SATBrowserConfig WITH (NOLOCK) WHERE &lt;ID column&gt; = 1.
        /// </summary>
        public CLS_GeneralConfig_Info GetGeneralConfigInfo()
        {
            DataTable dataTable = SqlHelper.ExecuteDatatable(
                string.Format(@"SELECT * FROM {1} WITH (NOLOCK) WHERE {0} = 1;", CLS_MAESTRA.FieldNames.ID, BookName),
                CONFIG.SystemConnectionString);

            // Uses only the first row. A null table or an empty result makes the method return
            // null rather than throw, so callers have to check for null before using the entity.
            if (dataTable != null && dataTable.Rows.Count > 0)
                return RowToGeneralConfigInfo(dataTable.Rows[0]);

            return null;
        }

        #endregion

        #region Interface Methods

        /// <summary>
        /// Converts one row into an entity. SELECT * has to return every column named here, because
        /// looking up a missing column name on a DataRow throws. Boolean columns use the "not
        /// DBNull and Convert.ToBoolean" pattern, so a null becomes false, and string columns use
        /// ToString, so a null becomes an empty string.
        /// </summary>
        private CLS_GeneralConfig_Info RowToGeneralConfigInfo(DataRow dataRow)
        {
            if (dataRow != null)
            {
                // IntervalDays, PartDay1 and PartDay2 go through int.Parse with no null check. A
                // database null turns into an empty string that int.Parse cannot read, so these
                // columns must hold integer text. ContrasenaSAT decrypts the trimmed stored text
                // and keeps the plain trimmed text when the decrypted result is null or empty.
                CLS_GeneralConfig_Info entity = new CLS_GeneralConfig_Info()
                {
                    TipoFecha = dataRow[nameof(GECAGeneralConfig.AuditaTipoFecha)].ToString(),

                    Id = Convert.ToInt32(dataRow[CLS_MAESTRA.FieldNames.ID]),
                    FolderFacturasEmitidas = dataRow[nameof(GECAGeneralConfig.AuditaRutaFacturasEmitidas)].ToString(),
                    FolderFacturasRecibidas = dataRow[nameof(GECAGeneralConfig.AuditaRutaFacturasRecibidas)].ToString(),
                    FolderRetencionesEmitidas = dataRow[nameof(GECAGeneralConfig.AuditaRutaRetencionesEmitidas)].ToString(),
                    FolderRetencionesRecibidas = dataRow[nameof(GECAGeneralConfig.AuditaRutaRetencionesRecibidas)].ToString(),
                    ImportErrorPath = dataRow[nameof(GECAGeneralConfig.AuditaRutaErrorArchivos)].ToString(),
                    ImportProcessedPath = dataRow[nameof(GECAGeneralConfig.AuditaRutaArchivosProcesados)].ToString(),
                    ImportXMLPath = dataRow[nameof(GECAGeneralConfig.AuditaRutaArchivosImportacion)].ToString(),
                    AutoImmportClient = dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarCliente)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarCliente)]),
                    AutoImmportProduct = dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarProducto)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarProducto)]),
                    AutoImmportSupplier = dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarProveedor)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarProveedor)]),
                    AutoImmportTrabajador = dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarTrabajador)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarTrabajador)]),
                    AutoImportSupplierProduct = dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarProveedorProducto)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarProveedorProducto)]),
                    AutoImportTrabajadorProduct = dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarTrabajadorProducto)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaAutoImportarTrabajadorProducto)]),
                    MostrarImpuestos = dataRow[nameof(GECAGeneralConfig.AuditaMostrarImpuestos)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaMostrarImpuestos)]),
                    MostrarImpuestosSum = dataRow[nameof(GECAGeneralConfig.AuditaMostrarImpuestosSum)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaMostrarImpuestosSum)]),
                    MostrarImpuestosDet = dataRow[nameof(GECAGeneralConfig.AuditaMostrarImpuestosDet)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaMostrarImpuestosDet)]),

                    ContrasenaSAT = string.IsNullOrEmpty(CLS_Encryption.Decrypt(dataRow[nameof(GECAGeneralConfig.AuditaContrasenaSAT)].ToString().Trim()))
                        ? dataRow[nameof(GECAGeneralConfig.AuditaContrasenaSAT)].ToString().Trim()
                        : CLS_Encryption.Decrypt(dataRow[nameof(GECAGeneralConfig.AuditaContrasenaSAT)].ToString().Trim()),
                    FormatOutputName = dataRow[nameof(GECAGeneralConfig.AuditaFormatOutputName)].ToString().Trim(),
                    ImportarEspirit = dataRow[nameof(GECAGeneralConfig.AuditaImportIntelisis)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaImportIntelisis)]),
                    IDProyEspirit = dataRow[nameof(GECAGeneralConfig.AuditaIDProyIntelisis)].ToString(),
                    IntervalDays = int.Parse(dataRow[nameof(GECAGeneralConfig.AuditaIntervalDays)].ToString().Trim()),
                    TryMonth = dataRow[nameof(GECAGeneralConfig.AuditaTryMonth)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaTryMonth)]),
                    PartDay1 = int.Parse(dataRow[nameof(GECAGeneralConfig.AuditaPartDay1)].ToString().Trim()),
                    PartDay2 = int.Parse(dataRow[nameof(GECAGeneralConfig.AuditaPartDay2)].ToString().Trim()),
                };

                // A null download frequency becomes 0. Otherwise the trimmed text is parsed as an
                // integer, so a non-numeric value throws.
                if (dataRow[nameof(GECAGeneralConfig.AuditaDescargaDiaria)] != DBNull.Value)
                {
                    entity.frecuenciaDescarga = int.Parse(dataRow[nameof(GECAGeneralConfig.AuditaDescargaDiaria)].ToString().Trim());
                }
                else
                {
                    entity.frecuenciaDescarga = 0;
                }

                // Enum.Parse also accepts numeric text. Update and Insert store
                // ((int)descargaAutomatica).ToString(), so a stored "1" reads back as the
                // TipoDescarga member whose value is 1. A null column falls back to Preguntar.
                if (dataRow[nameof(GECAGeneralConfig.AuditaDescargaAutomatica)] != DBNull.Value)
                {
                    entity.descargaAutomatica = (CLS_GeneralConfig_Info.TipoDescarga)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoDescarga), dataRow[nameof(GECAGeneralConfig.AuditaDescargaAutomatica)].ToString().Trim());
                }
                else
                {
                    entity.descargaAutomatica = CLS_GeneralConfig_Info.TipoDescarga.Preguntar;
                }



                // Follows the same numeric round trip as the download mode. A null column falls
                // back to TipoImportacion.Automatica.
                if (dataRow[nameof(GECAGeneralConfig.AuditaImportacionAutomatica)] != DBNull.Value)
                {
                    entity.ImportacionAutomatica = (CLS_GeneralConfig_Info.TipoImportacion)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoImportacion), dataRow[nameof(GECAGeneralConfig.AuditaImportacionAutomatica)].ToString().Trim());
                }
                else
                {
                    entity.ImportacionAutomatica = CLS_GeneralConfig_Info.TipoImportacion.Automatica;
                }

                // A null monitor mode falls back to TipoMonitor.Automatico. Non-null text goes
                // through Enum.Parse, which throws on text that is neither a member name nor a
                // number.
                if (dataRow[nameof(GECAGeneralConfig.AuditaMonitorAutomatico)] != DBNull.Value)
                {
                    entity.MonitorAutomatico = (CLS_GeneralConfig_Info.TipoMonitor)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoMonitor), dataRow[nameof(GECAGeneralConfig.AuditaMonitorAutomatico)].ToString().Trim());
                }
                else
                {
                    entity.MonitorAutomatico = CLS_GeneralConfig_Info.TipoMonitor.Automatico;
                }

                entity.VisualizarInmediatamente = dataRow[nameof(GECAGeneralConfig.AuditaVisualizarInmediatamente)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaVisualizarInmediatamente)]);

                // A null backup type falls back to TipoRespaldo.Ninguna. Any other value is parsed
                // from the integer text that Insert and Update wrote.
                if (dataRow[nameof(GECAGeneralConfig.AuditaTypeBackupZip)] != DBNull.Value)
                {
                    entity.TypeBackupZip = (CLS_GeneralConfig_Info.TipoRespaldo)Enum.Parse(typeof(CLS_GeneralConfig_Info.TipoRespaldo), dataRow[nameof(GECAGeneralConfig.AuditaTypeBackupZip)].ToString().Trim());
                }
                else
                {
                    entity.TypeBackupZip = CLS_GeneralConfig_Info.TipoRespaldo.Ninguna;
                }


                // Checks for DBNull explicitly and yields string.Empty. Plain ToString on a null
                // would give the same empty text, so both null-handling styles behave the same
                // here.
                entity.DownloadZipPath = dataRow[nameof(GECAGeneralConfig.AuditaRutaDescargaZip)] != DBNull.Value ? dataRow[nameof(GECAGeneralConfig.AuditaRutaDescargaZip)].ToString() : string.Empty;
                
                entity.ForceAnalysis = dataRow[nameof(GECAGeneralConfig.AuditaForceAnalisis)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaForceAnalisis)]);
                entity.LimpiarBitacora = dataRow[nameof(GECAGeneralConfig.AuditaLimpiarBitacora)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaLimpiarBitacora)]);
                // A null age in days becomes 0. Otherwise the trimmed text must parse as an
                // integer.
                entity.DiasAntiguedad = dataRow[nameof(GECAGeneralConfig.AuditaDiasAntigüedad)] == DBNull.Value ? 0 : int.Parse(dataRow[nameof(GECAGeneralConfig.AuditaDiasAntigüedad)].ToString().Trim());

                // The OutputPath column has no Audita prefix, because nameof yields the member
                // name as written on GECAGeneralConfig. A null becomes string.Empty, which keeps
                // the OutputPath.ToString() call in Insert and Update from hitting a null when an
                // entity read here is saved again.
                entity.OutputPath = dataRow[nameof(GECAGeneralConfig.OutputPath)] == DBNull.Value ? string.Empty : dataRow[nameof(GECAGeneralConfig.OutputPath)].ToString().Trim();

                entity.VisualizarResumen = dataRow[nameof(GECAGeneralConfig.AuditaVisualizarResumen)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaVisualizarResumen)]);
                entity.EstadoDeCuentaCombustible = dataRow[nameof(GECAGeneralConfig.AuditaEstadoCombustible)] != DBNull.Value && Convert.ToBoolean(dataRow[nameof(GECAGeneralConfig.AuditaEstadoCombustible)]);

                return entity;
            }
            // Reached only when the row argument is null. GetGeneralConfigInfo never passes one,
            // because it indexes Rows[0] only after checking the count.
            throw new ArgumentNullException("El objeto DataRow es nulo.");
        }

        /// <summary>
        /// Returns false only when the header table exists and holds a row whose ID is 1. Returns
        /// true when the header table name is empty or no such row exists. Unlike
        /// GetGeneralConfigInfo, it queries the resolved header table through this.ConnectionString
        /// rather than the BookName table.
        /// </summary>
        public bool IsGeneralConfigEmpty()
        {
            try
            {
                CLS_MAESTRA sBook = new CLS_MAESTRA();
                sBook.ConnectionString = this.ConnectionString;

                // Resolves the real table that stores this book's header rows. An empty result
                // skips the query and falls through to the final return true.
                sHeaderTableName = sBook.GetHeaderTableName(BookName);
                if (!String.IsNullOrEmpty(sHeaderTableName))
                {
                    DataTable data = SqlHelper.ExecuteDatatable(
                        string.Format(@"SELECT * FROM {0} WITH (NOLOCK) WHERE {1} = 1;", sHeaderTableName, CLS_MAESTRA.FieldNames.ID),
                        this.ConnectionString);

                    // Any returned row counts as existing configuration. The row's contents are
                    // not inspected.
                    if (data != null && data.Rows.Count > 0)
                    {
                        return false;
                    }
                    return true;
                }
            }
            catch (Exception error)
            {
                // Rethrows as a plain Exception that carries only the original message, so callers
                // see Exception rather than the original type.
                throw new Exception(error.Message);
            }
            // Reached only when the header table name is empty, which this method treats the same
            // as "no configuration".
            return true;
        }

        /// <summary>
        /// Deletes the header-table row whose ID equals Id. Returns 0 without touching the database
        /// when the header table name is empty.
        /// </summary>
        public int Delete(int Id)
        {
            try
            {
                CLS_MAESTRA sBook = new CLS_MAESTRA();
                sBook.ConnectionString = this.ConnectionString;

                sHeaderTableName = sBook.GetHeaderTableName(BookName);
                if (!String.IsNullOrEmpty(sHeaderTableName))
                {
                    // The format puts the table in slot 0, Id in slot 1 and the ID column in slot
                    // 2. For Id 5 this gives DELETE FROM <header table> WHERE <ID column> = 5. The
                    // integer is written straight into the SQL text, and the scalar result is cast
                    // to int.
                    return (int)SqlHelper.ExecuteScalar(string.Format(@"DELETE FROM {0} WHERE {2} = {1}", sHeaderTableName, Id, CLS_MAESTRA.FieldNames.ID),
                        this.ConnectionString);
                }
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
            // Returned only when the header table lookup yields an empty name. Errors do not
            // return 0; they surface through the catch.
            return 0;
        }

        /// <summary>
        /// Writes every entity property back to the record identified by GeneralConfigInfo.Id
        /// through Functions.UpdateinBook and returns that call's result. Returns 0 for a null
        /// entity or an empty header table name.
        /// </summary>
        public int Update(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            try
            {
                if (GeneralConfigInfo != null)
                {
                    // Each entry pairs a column name with its value as text and a field type.
                    // Insert builds the same set of columns, so a column added here must also be
                    // added there and read in RowToGeneralConfigInfo.
                    List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaFacturasEmitidas), GeneralConfigInfo.FolderFacturasEmitidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaFacturasRecibidas), GeneralConfigInfo.FolderFacturasRecibidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaRetencionesEmitidas), GeneralConfigInfo.FolderRetencionesEmitidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaRetencionesRecibidas), GeneralConfigInfo.FolderRetencionesRecibidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaTipoFecha), GeneralConfigInfo.TipoFecha, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaArchivosImportacion), GeneralConfigInfo.ImportXMLPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaArchivosProcesados), GeneralConfigInfo.ImportProcessedPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaErrorArchivos), GeneralConfigInfo.ImportErrorPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    // Booleans are stored as "1" or "0" with the TrueFalse type.
                    // RowToGeneralConfigInfo reads them back through Convert.ToBoolean.
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarCliente), GeneralConfigInfo.AutoImmportClient ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarProducto), GeneralConfigInfo.AutoImmportProduct ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarProveedor), GeneralConfigInfo.AutoImmportSupplier ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarProveedorProducto), GeneralConfigInfo.AutoImportSupplierProduct ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarTrabajador), GeneralConfigInfo.AutoImmportTrabajador ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarTrabajadorProducto), GeneralConfigInfo.AutoImportTrabajadorProduct ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));


                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMostrarImpuestos), GeneralConfigInfo.MostrarImpuestos ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMostrarImpuestosSum), GeneralConfigInfo.MostrarImpuestosSum ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMostrarImpuestosDet), GeneralConfigInfo.MostrarImpuestosDet ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));

                    // The password is passed exactly as held in the entity, with the NoEncrypted
                    // field type, unlike the plain Text type used for the path columns.
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaContrasenaSAT), GeneralConfigInfo.ContrasenaSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NoEncrypted));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaFormatOutputName), GeneralConfigInfo.FormatOutputName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaImportIntelisis), GeneralConfigInfo.ImportarEspirit ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaIDProyIntelisis), GeneralConfigInfo.IDProyEspirit, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    // Integer settings are sent as their decimal text. RowToGeneralConfigInfo
                    // parses that text back with int.Parse after trimming.
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaIntervalDays), GeneralConfigInfo.IntervalDays.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaTryMonth), GeneralConfigInfo.TryMonth ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaPartDay1), GeneralConfigInfo.PartDay1.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaPartDay2), GeneralConfigInfo.PartDay2.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaDescargaDiaria), GeneralConfigInfo.frecuenciaDescarga.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    // Enum settings are stored as their integer value, not their name. For
                    // example, a member with value 2 is written as "2", which Enum.Parse maps back
                    // to the same member when the row is read.
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaDescargaAutomatica), ((int)GeneralConfigInfo.descargaAutomatica).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaImportacionAutomatica), ((int)GeneralConfigInfo.ImportacionAutomatica).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMonitorAutomatico), ((int)GeneralConfigInfo.MonitorAutomatico).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaVisualizarInmediatamente), GeneralConfigInfo.VisualizarInmediatamente ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaDescargaZip), GeneralConfigInfo.DownloadZipPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaTypeBackupZip), ((int)GeneralConfigInfo.TypeBackupZip).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaForceAnalisis), GeneralConfigInfo.ForceAnalysis ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaLimpiarBitacora), GeneralConfigInfo.LimpiarBitacora ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaDiasAntigüedad), GeneralConfigInfo.DiasAntiguedad.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));


                    // Calls ToString on OutputPath, so OutputPath must not be null. Entities
                    // loaded by RowToGeneralConfigInfo always carry at least string.Empty.
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.OutputPath), GeneralConfigInfo.OutputPath.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaVisualizarResumen), GeneralConfigInfo.VisualizarResumen ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaEstadoCombustible), GeneralConfigInfo.EstadoDeCuentaCombustible ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));

                    CLS_MAESTRA sBook = new CLS_MAESTRA();
                    sBook.ConnectionString = this.ConnectionString;

                    // The header table name is checked only after the whole field list is built.
                    // An empty name discards the list, and the method returns 0.
                    sHeaderTableName = sBook.GetHeaderTableName(BookName);
                    if (!String.IsNullOrEmpty(sHeaderTableName))
                    {
                        // The null argument is passed in the same position Insert uses. The record
                        // is chosen by GeneralConfigInfo.Id, not by the fixed ID 1 that the read
                        // methods query.
                        return Functions.UpdateinBook(BookName, fieldValues, null, GeneralConfigInfo.Id, this.ConnectionString);
                    }
                }
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
            // Reached when the entity is null or the header table name is empty.
            return 0;
        }

        /// <summary>
        /// Mirrors Update column for column: same values and field types, with only the order of
        /// the three import-path entries different. It returns whatever Functions.InsertinBook
        /// returns, or 0 for a null entity or an empty header table name.
        /// </summary>
        public int Insert(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            try
            {
                if (GeneralConfigInfo != null)
                {
                    List<CLS_FieldValues> fieldValues = new List<CLS_FieldValues>();
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaFacturasEmitidas), GeneralConfigInfo.FolderFacturasEmitidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaFacturasRecibidas), GeneralConfigInfo.FolderFacturasRecibidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaRetencionesEmitidas), GeneralConfigInfo.FolderRetencionesEmitidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaRetencionesRecibidas), GeneralConfigInfo.FolderRetencionesRecibidas, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaTipoFecha), GeneralConfigInfo.TipoFecha, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaErrorArchivos), GeneralConfigInfo.ImportErrorPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaArchivosProcesados), GeneralConfigInfo.ImportProcessedPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaArchivosImportacion), GeneralConfigInfo.ImportXMLPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarCliente), GeneralConfigInfo.AutoImmportClient ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarProducto), GeneralConfigInfo.AutoImmportProduct ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarProveedor), GeneralConfigInfo.AutoImmportSupplier ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarProveedorProducto), GeneralConfigInfo.AutoImportSupplierProduct ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarTrabajador), GeneralConfigInfo.AutoImmportTrabajador ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaAutoImportarTrabajadorProducto), GeneralConfigInfo.AutoImportTrabajadorProduct ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMostrarImpuestos), GeneralConfigInfo.MostrarImpuestos ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMostrarImpuestosSum), GeneralConfigInfo.MostrarImpuestosSum ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMostrarImpuestosDet), GeneralConfigInfo.MostrarImpuestosDet ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaContrasenaSAT), GeneralConfigInfo.ContrasenaSAT, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.NoEncrypted));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaFormatOutputName), GeneralConfigInfo.FormatOutputName, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaImportIntelisis), GeneralConfigInfo.ImportarEspirit ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaIDProyIntelisis), GeneralConfigInfo.IDProyEspirit, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaIntervalDays), GeneralConfigInfo.IntervalDays.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaTryMonth), GeneralConfigInfo.TryMonth ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaPartDay1), GeneralConfigInfo.PartDay1.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaPartDay2), GeneralConfigInfo.PartDay2.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaDescargaDiaria), GeneralConfigInfo.frecuenciaDescarga.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaDescargaAutomatica), ((int)GeneralConfigInfo.descargaAutomatica).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaImportacionAutomatica), ((int)GeneralConfigInfo.ImportacionAutomatica).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaMonitorAutomatico), ((int)GeneralConfigInfo.MonitorAutomatico).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaVisualizarInmediatamente), GeneralConfigInfo.VisualizarInmediatamente ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaRutaDescargaZip), GeneralConfigInfo.DownloadZipPath, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaTypeBackupZip), ((int)GeneralConfigInfo.TypeBackupZip).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaForceAnalisis), GeneralConfigInfo.ForceAnalysis ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaLimpiarBitacora), GeneralConfigInfo.LimpiarBitacora ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaDiasAntigüedad), GeneralConfigInfo.DiasAntiguedad.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.OutputPath), GeneralConfigInfo.OutputPath.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));

                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaVisualizarResumen), GeneralConfigInfo.VisualizarResumen ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));
                    fieldValues.Add(new CLS_FieldValues(nameof(GECAGeneralConfig.AuditaEstadoCombustible), GeneralConfigInfo.EstadoDeCuentaCombustible ? "1" : "0", CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TrueFalse));

                    CLS_MAESTRA sBook = new CLS_MAESTRA();
                    sBook.ConnectionString = this.ConnectionString;

                    sHeaderTableName = sBook.GetHeaderTableName(BookName);
                    if (!String.IsNullOrEmpty(sHeaderTableName))
                    {
                        // No Id is passed here, unlike Update. The inserted record's ID is
                        // therefore left to InsertinBook, and GetGeneralConfigInfo and
                        // IsGeneralConfigEmpty find the row only if that ID is 1.
                        return Functions.InsertinBook(BookName, fieldValues, null, this.ConnectionString);
                    }
                }
            }
            catch (Exception error)
            {
                throw new Exception(error.Message);
            }
            return 0;
        }

        /// <summary>
        /// Updates only the summary-display flag of the row whose ID is 1 in the table named by
        /// BookName, without resolving the header table. Returns the affected row count from
        /// ExecuteNonQuery.
        /// </summary>
        public int UpdateFieldVisualizarResumen(bool Enabled)
        {
            try
            {
                // With Enabled true this produces UPDATE SATBrowserConfig SET
                // AuditaVisualizarResumen = 1 WHERE <ID column> = 1. Without a matching row it
                // affects nothing and returns 0.
                return SqlHelper.ExecuteNonQuery(
                    string.Format(@"UPDATE {0} SET {1} = {2} WHERE {3} = 1", BookName, nameof(Core.DataLayer.GECAGeneralConfig.AuditaVisualizarResumen), Enabled ? 1 : 0, CLS_MAESTRA.FieldNames.ID),
                    this.ConnectionString);
            }
            catch
            {
                // Every exception is swallowed and reported as 0, so a 0 result can mean either
                // that no row matched or that the statement failed.
                return 0;
            }
        }
        #endregion

    }
}

/*
 * Reads and writes the PagosERP book and builds the ERP-versus-SAT payment comparison report from
 * it. The book's physical header table name is looked up once, at construction. Single records go
 * through the shared eBOOK InsertinBook and UpdateinBook helpers, while lookups and deletes fill
 * resource SQL templates with the header table name and with values passed through EscapeSqlValue.
 * The bulk import first removes earlier rows for the incoming documents (ProcesarPagosERP or
 * ProcesarPagosERPSql), then rebuilds each kept row in a schema-shaped table and bulk-loads it in
 * batches of up to 1000, numbering rows from the folio held in FolioSAT. The report path runs a
 * stored procedure, annotates every row in AgregarCamposReporte using day windows loaded into
 * arrPlantillas, and splits the result into three related tables. Several methods read or
 * overwrite the process-wide connection settings in GLOBAL.CONFIG, which every instance shares.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Collections;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.PROCNASA.DataAccess;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// An instance is only usable when GLOBAL.CONFIG.SystemConnectionString was non-empty at the
    /// moment it was built. Otherwise every field the constructor sets stays null, methods guarded
    /// by strBookHeaderTable fall back to their default results, and the import path fails as soon
    /// as it reaches _entity. Instances also carry mutable state between calls (FolioSAT,
    /// arrPlantillas, ConfigERPInfo), so running one import or one report at a time per instance
    /// keeps those values consistent.
    /// </summary>
    public class CLS_PagosERP_DAL
    {
        #region CLS_PagosERP_DAL

        /// <summary>
        /// Holds the ERP settings used by the report. The constructor places an empty instance
        /// here, and ObtenerConfiguracionReporte replaces it with the first stored configuration
        /// every time AgregarCamposReporte runs. The tolerance DiferenciaCantidades and the cutoff
        /// FechaEntradaVigor are read from it immediately after that reload.
        /// </summary>
        CLS_ConfigERPInfo ConfigERPInfo;
        /// <summary>
        /// Book key shared by every call in this class. It resolves the header table, loads the
        /// book entity, names the target of InsertinBook and UpdateinBook, and selects both the
        /// folio counter and the table schema used by the bulk import. Changing it moves all of
        /// those together.
        /// </summary>
        public const string BookName = "PagosERP";
        /// <summary>
        /// Book master-data access created in the constructor. Within this class it is used only to
        /// resolve the header table name; being public, it can be reached from other code as well.
        /// </summary>
        public LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Physical table behind the book, resolved once by the constructor. Nearly every SQL
        /// template here receives it as its first placeholder. Most query methods test it for empty
        /// before doing anything and, when it is empty, skip the database entirely and return 0,
        /// null or int.MinValue instead.
        /// </summary>
        string strBookHeaderTable;
        /// <summary>
        /// Initialisation is all-or-nothing. With an empty global system connection string none of
        /// the assignments below run, so ConnectionString, MaestraDAL, the header table name,
        /// ConfigERPInfo, _bal and _entity all remain null.
        /// </summary>
        public CLS_PagosERP_DAL()
        {
            if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                // The current global value is copied into this instance's own property. A later
                // change to GLOBAL.CONFIG.SystemConnectionString, for example by
                // CargarReporteEjecutivo or VerifySelectProject, does not reach this property,
                // although methods that read the global directly do see the new value.
                ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
                MaestraDAL = new CLS_MAESTRA();
                // MaestraDAL has to exist before this lookup, which is why it is created on the
                // line above. The name returned here is what the later SQL templates and the bulk
                // copy use as their target table.
                strBookHeaderTable = MaestraDAL.GetHeaderTableName(BookName);
                ConfigERPInfo = new CLS_ConfigERPInfo();
                _bal = new CLS_Book();
                // The book entity is loaded once here. Its Id is stamped into the book-identifier
                // column of every row that InsertarBookPagoERP builds.
                _entity = _bal.GetBook(BookName);
            }
        }

        /// <summary>
        /// Plain wrapper over _strconn with no validation. Whatever is assigned is used by the
        /// single-record methods, the deletes, the procedure checks and the lookups. It is not used
        /// by the stored-procedure reports or by InsertBulk, which read the global setting instead.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return _strconn;
            }
            set
            {
                _strconn = value;
            }
        }

        string _strconn;
        /// <summary>
        /// Day windows from the ERP configuration, one pair per template stored as {DiasMinimo,
        /// DiasMaximo}, in the order of ConfigERPInfo.Plantillas. The array is null until
        /// ObtenerConfiguracionReporte runs. AgregarCamposReporte reads entries 3, 4 and 5, so the
        /// configuration needs at least six templates or indexing goes out of range.
        /// </summary>
        int[][] arrPlantillas;
        #endregion

        /// <summary>
        /// Progress sink for the import. It has to be assigned before ImportBulkERP or
        /// ImportBulkERPOfSQL is called, because both fire events on it before doing any other
        /// work. ConciliarPagos hands the same object on to the reconciliation class.
        /// </summary>
        public LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack CallBack
        {
            get
            {
                return _CBBackground;
            }
            set
            {
                _CBBackground = value;
            }
        }

        LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack _CBBackground;

        /// <summary>
        /// Book business object and the book it returned for BookName, both set in the constructor.
        /// _entity stays null when the constructor skipped initialisation.
        /// </summary>
        CLS_Book _bal;
        CLS_BookInfo _entity;
        /// <summary>
        /// Running Id base for the bulk import. ImportBulkERP and ImportBulkERPOfSQL read it from
        /// the folio table before their loop and again after each flushed batch, and
        /// InsertarBookPagoERP adds the row's position within the batch to it. Because it is
        /// instance state, two imports running on the same object at once would share and overwrite
        /// it.
        /// </summary>
        int FolioSAT;

        #region Métodos

        /// <summary>
        ///Método encargado de insertar un pagoerp
        /// </summary>
        /// <param name="PagosERPInfo">Contiene todos los valores necesarios para la inserción</param>
        /// <returns>Id del pagoERP insertada</returns>        
        public int Insert(CLS_PagosERPInfo PagosERPInfo)
        {
            // Every entity property is turned into a (column name, text, field type) triple and
            // handed to InsertinBook, which returns the new Id. Dates and numbers are converted
            // with ToString(), so their text follows the current thread culture, and a null
            // nullable date becomes an empty string. MetodoPago and Comentarios have ToString()
            // called on them directly, so neither may be null.
            int _Id = 0;
            try
            {
                if (PagosERPInfo != null)
                {
                    List<CLS_FieldValues> lstFields = new List<CLS_FieldValues>();
                    lstFields.Add(new CLS_FieldValues("Version", PagosERPInfo.Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("RFCEmisor", PagosERPInfo.RFCEmisor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("OrigenComprobante", PagosERPInfo.OrigenComprobante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("TipoComprobante", PagosERPInfo.TipoComprobante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("NoDocumentoPago", PagosERPInfo.NoDocumentoPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("SeriePago", PagosERPInfo.SeriePago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FolioPago", PagosERPInfo.FolioPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("UUIDPago", PagosERPInfo.UUIDPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("ClaveProveedor", PagosERPInfo.ClaveProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("RFCProveedor", PagosERPInfo.RFCProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("RazonSocialProveedor", PagosERPInfo.RazonSocialProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FechaPago", PagosERPInfo.FechaPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    lstFields.Add(new CLS_FieldValues("FormaPago", PagosERPInfo.FormaPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("Moneda", PagosERPInfo.Moneda, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("TipoCambio", PagosERPInfo.TipoCambio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("MontoPago", PagosERPInfo.MontoPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("FechaRegistro", PagosERPInfo.FechaRegistro.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    lstFields.Add(new CLS_FieldValues("SerieFactura", PagosERPInfo.SerieFactura, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FolioFactura", PagosERPInfo.FolioFactura, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("UUIDFactura", PagosERPInfo.UUIDFactura, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FechaFacturacion", PagosERPInfo.FechaFacturacion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    lstFields.Add(new CLS_FieldValues("MonedaDR", PagosERPInfo.MonedaDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("TipoCambioDR", PagosERPInfo.TipoCambioDR.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("Parcialidad", PagosERPInfo.Parcialidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("ImporteFactura", PagosERPInfo.ImporteFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("ImportePagado", PagosERPInfo.ImportePagado.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("SaldoFactura", PagosERPInfo.SaldoFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("Departamento", PagosERPInfo.Departamento, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("ReferenciaERP", PagosERPInfo.ReferenciaERP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    // The book column is named has_error while the property is HasError. The bool
                    // is sent as its ToString() text, which is True or False.
                    lstFields.Add(new CLS_FieldValues("has_error", PagosERPInfo.HasError.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    lstFields.Add(new CLS_FieldValues("MetodoPago", PagosERPInfo.MetodoPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("Comentarios", PagosERPInfo.Comentarios.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));

                    // Writes through the connection this instance captured at construction, not
                    // the global one. The value returned is passed back unchanged as the new
                    // record's Id.
                    _Id = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(CLS_PagosERP_DAL.BookName, lstFields, null, ConnectionString);
                }
                else
                {
                    // This throw sits inside the try, so the catch below rewraps it. A null
                    // argument therefore surfaces as the CLS_PagosERP_Error message with the
                    // null-object message embedded in it.
                    throw new Exception(Resources.CLS_PagosERP_NullObject);
                }
            }
            catch (Exception ex)
            {
                // Every failure, including those from the field conversions above, leaves as a
                // plain Exception whose text is the formatted resource. The original exception
                // type and stack are not kept as an InnerException.
                throw new Exception(string.Format(Resources.CLS_PagosERP_Error, ex.Message));
            }
            return _Id;
        }

        /// <summary>
        ///Método encargado de actualizar un pagoerp
        /// </summary>
        /// <param name="PagosERPInfo">Contiene todos los valores necesarios para la actualización</param>
        /// <returns>Número de elmentos actualizados</returns>        
        public int Update(CLS_PagosERPInfo PagosERPInfo)
        {
            // Sends the same 32 fields as Insert, in the same order, and identifies the record by
            // PagosERPInfo.Id. Adding a column to the book means adding it to both lists. An Id
            // that matches nothing is not treated as an error here; the count reported by
            // UpdateinBook is simply returned.
            int _IdRegsAfected = 0;
            try
            {
                if (PagosERPInfo != null)
                {
                    List<CLS_FieldValues> lstFields = new List<CLS_FieldValues>();
                    lstFields.Add(new CLS_FieldValues("Version", PagosERPInfo.Version, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("RFCEmisor", PagosERPInfo.RFCEmisor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("OrigenComprobante", PagosERPInfo.OrigenComprobante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("TipoComprobante", PagosERPInfo.TipoComprobante, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("NoDocumentoPago", PagosERPInfo.NoDocumentoPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("SeriePago", PagosERPInfo.SeriePago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FolioPago", PagosERPInfo.FolioPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("UUIDPago", PagosERPInfo.UUIDPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("ClaveProveedor", PagosERPInfo.ClaveProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("RFCProveedor", PagosERPInfo.RFCProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("RazonSocialProveedor", PagosERPInfo.RazonSocialProveedor, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FechaPago", PagosERPInfo.FechaPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    lstFields.Add(new CLS_FieldValues("FormaPago", PagosERPInfo.FormaPago, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("Moneda", PagosERPInfo.Moneda, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("TipoCambio", PagosERPInfo.TipoCambio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("MontoPago", PagosERPInfo.MontoPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("FechaRegistro", PagosERPInfo.FechaRegistro.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    lstFields.Add(new CLS_FieldValues("SerieFactura", PagosERPInfo.SerieFactura, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FolioFactura", PagosERPInfo.FolioFactura, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("UUIDFactura", PagosERPInfo.UUIDFactura, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("FechaFacturacion", PagosERPInfo.FechaFacturacion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Date));
                    lstFields.Add(new CLS_FieldValues("MonedaDR", PagosERPInfo.MonedaDR, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("TipoCambioDR", PagosERPInfo.TipoCambioDR.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("Parcialidad", PagosERPInfo.Parcialidad, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("ImporteFactura", PagosERPInfo.ImporteFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("ImportePagado", PagosERPInfo.ImportePagado.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("SaldoFactura", PagosERPInfo.SaldoFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Double));
                    lstFields.Add(new CLS_FieldValues("Departamento", PagosERPInfo.Departamento, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("ReferenciaERP", PagosERPInfo.ReferenciaERP, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("has_error", PagosERPInfo.HasError.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Boolean));
                    lstFields.Add(new CLS_FieldValues("MetodoPago", PagosERPInfo.MetodoPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    lstFields.Add(new CLS_FieldValues("Comentarios", PagosERPInfo.Comentarios.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));

                    // Id must be the record's book Id, as filled by GetEntityObject. A default 0
                    // is passed through unchanged.
                    _IdRegsAfected = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(CLS_PagosERP_DAL.BookName, lstFields, null, PagosERPInfo.Id, ConnectionString);
                }
                else
                {
                    throw new Exception(Resources.CLS_PagosERP_NullObject);
                }
            }
            catch (Exception ex)
            {
                // Wrapped with the update-specific resource message, so callers can tell an update
                // failure from an insert failure only by its text.
                throw new Exception(string.Format(Resources.CLS_PagosERP_ErrorUpdated, ex.Message));
            }
            return _IdRegsAfected;
        }

        /// <summary>
        /// Método encargado de borrar los pagos de un documento de pago
        /// </summary>
        /// <param name="DoctoPago">Número del documento de pago a borrar</param>
        /// <returns>IdRegsAfected</returns>
        public int DeletePagoByDoctoPago(string DoctoPago)
        {
            // Deletes every header row whose document-number column equals the given value.
            // EscapeSqlValue doubles quotes first, so A'1 is formatted in as A''1. The scalar
            // result is converted to int, so a null result yields 0. When the header table is
            // unknown, no query runs and 0 is returned.
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(Resources.Query_DeletePagoByDoctoPago, strBookHeaderTable, Variables.CLS_PagosERP_NoDocto, EscapeSqlValue(DoctoPago)), ConnectionString));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_DeleteByNoDocPagoException, ex.Message));
            }
            return 0;
        }
        /// <summary>
        /// Picks the column to match from Origen: the ERP origin deletes by document number, the
        /// client origin by supplier key, and the supplier origin by supplier RFC. For any other
        /// Origen, filtTemp stays empty. DoctosPago is a comma list and each non-empty piece gets
        /// its own delete, so A,,B, runs two statements, one for A and one for B. A null DoctosPago
        /// makes Split throw, and the catch below rewraps that.
        /// </summary>
        public void DeletePagoByOrigen(string DoctosPago, string Origen)
        {
            try
            {
                string filtTemp = string.Empty;
                if (!string.IsNullOrEmpty(strBookHeaderTable))
                {
                    if (Origen == LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Variables.ORIGENCOMPROBANTE_ERP) { filtTemp = Variables.CLS_PagosERP_NoDocto; }
                    else if (Origen == LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Variables.ORIGENCOMPROBANTE_CLIENTE) { filtTemp = Variables.CLS_PagosERP_ClaveProveedor; }
                    else if (Origen == LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Variables.ORIGENCOMPROBANTE_PROVEEDOR) { filtTemp = Variables.CLS_PagosERP_RFCProveedor; }
                    foreach (string sDocto in DoctosPago.Split(','))
                    {
                        if (!string.IsNullOrEmpty(sDocto))
                        {
                            SqlHelper.ExecuteScalar(string.Format(Resources.Query_DeletePagoByDoctoPago, strBookHeaderTable, filtTemp, EscapeSqlValue(sDocto)), ConnectionString);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_DeleteByNoDocPagoException, ex.Message));
            }
        }
        /// <summary>
        /// Returns the book Id of the first row matching both the payment document number and the
        /// invoice UUID. It returns 0 when the table is unknown, when nothing matches, or when the
        /// Id cell is empty. The Id text is trimmed and then parsed, so a non-numeric value throws
        /// and is rewrapped. Any rows beyond the first are ignored.
        /// </summary>
        public int FindIdByDoctoPagoUUID(string DoctoPago, string UUIDFactura)
        {
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable))
                {
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format(Resources.Query_FindIdByDoctoPagoUUID, strBookHeaderTable, Variables.CLS_PagosERP_NoDocto, EscapeSqlValue(DoctoPago), Variables.CLS_PagosERP_UUIDFactura, EscapeSqlValue(UUIDFactura)), ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        if (dt.Rows[0] != null)
                        {
                            if (!string.IsNullOrEmpty(dt.Rows[0][Variables.Id].ToString()))
                            {
                                return Convert.ToInt32(dt.Rows[0][Variables.Id].ToString().Trim());
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_FindIdByDoctoPagoUUIDException, ex.Message));
            }
            return 0;
        }
        /// <summary>
        /// Same lookup as FindIdByDoctoPagoUUID, but keyed on invoice series and folio instead of
        /// UUID. The three values are escaped separately and fill alternating column and value
        /// placeholders after the table name.
        /// </summary>
        public int FindIdByDoctoPagoSerieFolio(string DoctoPago, string Serie, string Folio)
        {
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable))
                {
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format(Resources.Query_FindIdByDoctoPagoSerieFolio, strBookHeaderTable, Variables.CLS_PagosERP_NoDocto, EscapeSqlValue(DoctoPago), Variables.CLS_PagosERP_SerieFactura, EscapeSqlValue(Serie), Variables.CLS_PagosERP_FolioFactura, EscapeSqlValue(Folio)), ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        if (dt.Rows[0] != null)
                        {
                            if (!string.IsNullOrEmpty(dt.Rows[0][Variables.Id].ToString()))
                            {
                                return Convert.ToInt32(dt.Rows[0][Variables.Id].ToString().Trim());
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_FindIdByDoctoPagoUUIDException, ex.Message));
            }
            return 0;
        }

        /// <summary>
        /// Método que obtiene un objeto CLS_PagosERPInfo a través de un Id
        /// </summary>
        /// <param name="Id">Id a buscar</param>
        /// <returns>Objeto CLS_PagosERPInfo</returns>
        public CLS_PagosERPInfo GetEntityObject(long Id)
        {
            // Loads one record by Id and maps its first row through the DataRow overload,
            // returning null when no row comes back. An unresolved header table throws inside the
            // try, so the caller sees the table-not-found text nested inside the
            // GetEntityObjectException message. Id is a long and is formatted straight into the
            // query text.
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable))
                {
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format(Resources.Query_GetPagosERPById, strBookHeaderTable, Id), ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                }
                else
                {
                    throw new Exception(string.Format(Resources.CLS_PagosERP_TableNotFound, BookName));
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_GetEntityObjectException, ex.Message));
            }
        }

        /// <summary>
        /// Método que llena un objeto CLS_PagosERPInfo a través de un DataRow
        /// </summary>
        /// <param name="Row">Objeto DataRow con los datos</param>
        /// <returns>Objeto CLS_PagosERPInfo con los datos del DataRow</returns>
        public CLS_PagosERPInfo GetEntityObject(DataRow Row)
        {
            // Copies each column into the entity by name. A missing column makes the indexer
            // throw, so the row must come from a query that returns every column used here. A
            // database NULL reads as DBNull.Value, not null, so text fields receive an empty
            // string. Both UUIDs are upper-cased on the way in.
            try
            {
                if (Row != null)
                {
                    CLS_PagosERPInfo entity = new CLS_PagosERPInfo();
                    if (Row[Variables.Id] != null)
                    {
                        // Int32.Parse works on the Id text. An empty (DBNull) Id throws
                        // FormatException, which ends in the catch at the bottom.
                        entity.Id = Int32.Parse(Row[Variables.Id].ToString());
                    }
                    if (Row["Version"] != null)
                    {
                        entity.Version = Row["Version"].ToString();
                    }
                    if (Row["RFCEmisor"] != null)
                    {
                        entity.RFCEmisor = Row["RFCEmisor"].ToString();
                    }
                    if (Row["OrigenComprobante"] != null)
                    {
                        entity.OrigenComprobante = Row["OrigenComprobante"].ToString();
                    }
                    if (Row["TipoComprobante"] != null)
                    {
                        entity.TipoComprobante = Row["TipoComprobante"].ToString();
                    }
                    if (Row["NoDocumentoPago"] != null)
                    {
                        entity.NoDocumentoPago = Row["NoDocumentoPago"].ToString();
                    }
                    if (Row["SeriePago"] != null)
                    {
                        entity.SeriePago = Row["SeriePago"].ToString();
                    }
                    if (Row["FolioPago"] != null)
                    {
                        entity.FolioPago = Row["FolioPago"].ToString();
                    }
                    if (Row["UUIDPago"] != null)
                    {
                        entity.UUIDPago = Row["UUIDPago"].ToString().ToUpper();
                    }
                    if (Row["ClaveProveedor"] != null)
                    {
                        entity.ClaveProveedor = Row["ClaveProveedor"].ToString();
                    }
                    if (Row["RFCProveedor"] != null)
                    {
                        entity.RFCProveedor = Row["RFCProveedor"].ToString();
                    }
                    if (Row["RazonSocialProveedor"] != null)
                    {
                        entity.RazonSocialProveedor = Row["RazonSocialProveedor"].ToString();
                    }
                    DateTime tempDateTime;
                    // FechaPago and FechaRegistro are left unset when the cell is empty. They are
                    // set to null only when text is present but cannot be parsed. Parsing uses the
                    // current culture, so day-first and month-first settings can read the same
                    // text differently.
                    if (Row["FechaPago"] != null && !string.IsNullOrEmpty(Row["FechaPago"].ToString()))
                    {
                        if (DateTime.TryParse(Row["FechaPago"].ToString(), out tempDateTime))
                        {
                            entity.FechaPago = tempDateTime;
                        }
                        else
                        {
                            entity.FechaPago = null;
                        }
                    }
                    if (Row["FormaPago"] != null)
                    {
                        entity.FormaPago = Row["FormaPago"].ToString();
                    }
                    if (Row["Moneda"] != null)
                    {
                        entity.Moneda = Row["Moneda"].ToString();
                    }
                    if (Row["TipoCambio"] != null && !string.IsNullOrEmpty(Row["TipoCambio"].ToString()))
                    {
                        // Amounts go through ConvertFromObjectToDecimal, which gives 0 for
                        // unparseable text, so a corrupt amount reads as 0 rather than failing the
                        // mapping.
                        entity.TipoCambio = ConvertFromObjectToDecimal(Row["TipoCambio"].ToString());
                    }
                    if (Row["MontoPago"] != null && !string.IsNullOrEmpty(Row["MontoPago"].ToString()))
                    {
                        entity.MontoPago = ConvertFromObjectToDecimal(Row["MontoPago"].ToString());
                    }
                    if (Row["FechaRegistro"] != null && !string.IsNullOrEmpty(Row["FechaRegistro"].ToString()))
                    {
                        if (DateTime.TryParse(Row["FechaRegistro"].ToString(), out tempDateTime))
                        {
                            entity.FechaRegistro = tempDateTime;
                        }
                        else
                        {
                            entity.FechaRegistro = null;
                        }
                    }
                    if (Row["SerieFactura"] != null)
                    {
                        entity.SerieFactura = Row["SerieFactura"].ToString();
                    }
                    if (Row["FolioFactura"] != null)
                    {
                        entity.FolioFactura = Row["FolioFactura"].ToString();
                    }
                    if (Row["UUIDFactura"] != null)
                    {
                        entity.UUIDFactura = Row["UUIDFactura"].ToString().ToUpper();
                    }
                    // Unlike the two dates above, this test has no empty-text check. An empty
                    // FechaFacturacion therefore fails TryParse and becomes null, rather than
                    // staying unset.
                    if (Row["FechaFacturacion"] != null)
                    {
                        if (DateTime.TryParse(Row["FechaFacturacion"].ToString(), out tempDateTime))
                        {
                            entity.FechaFacturacion = tempDateTime;
                        }
                        else
                        {
                            entity.FechaFacturacion = null;
                        }
                    }
                    if (Row["MonedaDR"] != null)
                    {
                        entity.MonedaDR = Row["MonedaDR"].ToString();
                    }
                    if (Row["TipoCambioDR"] != null && !string.IsNullOrEmpty(Row["TipoCambioDR"].ToString()))
                    {
                        entity.TipoCambioDR = ConvertFromObjectToDecimal(Row["TipoCambioDR"].ToString());
                    }
                    if (Row["Parcialidad"] != null)
                    {
                        entity.Parcialidad = Row["Parcialidad"].ToString();
                    }
                    if (Row["ImporteFactura"] != null && !string.IsNullOrEmpty(Row["ImporteFactura"].ToString()))
                    {
                        entity.ImporteFactura = ConvertFromObjectToDecimal(Row["ImporteFactura"].ToString());
                    }
                    if (Row["ImportePagado"] != null && !string.IsNullOrEmpty(Row["ImportePagado"].ToString()))
                    {
                        entity.ImportePagado = ConvertFromObjectToDecimal(Row["ImportePagado"].ToString());
                    }
                    if (Row["SaldoFactura"] != null && !string.IsNullOrEmpty(Row["SaldoFactura"].ToString()))
                    {
                        entity.SaldoFactura = ConvertFromObjectToDecimal(Row["SaldoFactura"].ToString());
                    }
                    if (Row["Departamento"] != null)
                    {
                        entity.Departamento = Row["Departamento"].ToString();
                    }
                    if (Row["ReferenciaERP"] != null)
                    {
                        entity.ReferenciaERP = Row["ReferenciaERP"].ToString();
                    }
                    // Convert.ToBoolean(string) accepts only True or False, in any case and with
                    // surrounding spaces allowed; that is also how a bit column's value prints. A
                    // NULL has_error gives an empty string, which throws FormatException.
                    if (Row["has_error"] != null)
                    {
                        entity.HasError = Convert.ToBoolean(Row["has_error"].ToString());
                    }
                    else
                    {
                        entity.HasError = false;
                    }
                    if (Row["MetodoPago"] != null)
                    {
                        entity.MetodoPago = Row["MetodoPago"].ToString();
                    }
                    if (Row["Comentarios"] != null)
                    {
                        entity.Comentarios = Row["Comentarios"].ToString();
                    }
                    return entity;
                }
                else
                {
                    throw new Exception(Resources.CLS_PagosERP_NullRow);
                }
            }
            catch (Exception ex)
            {
                // All mapping failures are rewrapped under one fixed resource message, with the
                // original exception text inserted into it.
                throw new Exception(string.Format(Resources.CLS_PagosERP_DeleteByNoDocPagoException, ex.Message));
            }
        }

        /// <summary>
        /// Returns a double. Trimmed text is parsed with double.TryParse in the current culture;
        /// null, blank or unparseable input gives 0. For example, " 12.5 " gives 12.5 where the
        /// point is the decimal separator. Under that same culture "12,5" gives 125, because the
        /// comma is accepted as a group separator.
        /// </summary>
        private double ConvertFromObjectToDecimal(Object Dato)
        {
            try
            {
                double dTemp;
                if (Dato != null && !string.IsNullOrEmpty(Dato.ToString().Trim()) && double.TryParse(Dato.ToString().Trim(), out dTemp))
                {
                    return dTemp;
                }

                return 0;

            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Doubles every single quote so the value can sit inside a quoted SQL literal; D'10
        /// becomes D''10. Null passes through as null, which string.Format and string.Join render
        /// as empty text. No other character is changed.
        /// </summary>
        private static string EscapeSqlValue(string Valor)
        {
            return Valor == null ? null : Valor.Replace("'", "''");
        }

        /// <summary>
        /// Asks the external server for OBJECT_ID of the given name. The name is passed as a
        /// parameter rather than spliced into the query text. ArgumentException is thrown when the
        /// result is NULL, meaning the name resolves to no object; a null tableName is sent as
        /// DBNull and ends the same way. The connection is opened and disposed within this call.
        /// </summary>
        private static void VerificarTablaExterna(string tableName, string ConnectionStringExternal)
        {
            using (SqlConnection cn = new SqlConnection(ConnectionStringExternal))
            using (SqlCommand cmd = new SqlCommand("SELECT OBJECT_ID(@TableName)", cn))
            {
                cmd.Parameters.Add("@TableName", SqlDbType.NVarChar, 776).Value = (object)tableName ?? DBNull.Value;
                cn.Open();
                object objId = cmd.ExecuteScalar();
                if (objId == null || objId == DBNull.Value)
                {
                    throw new ArgumentException(string.Format("La tabla {0} no existe.", tableName));
                }
            }
        }

        /// <summary>
        /// Método encargado de vaciar la tabla temporal antes de cada carga
        /// </summary>
        /// <returns>Int32 del total de registros borrados</returns>
        public int VaciarTemp()
        {
            // Runs the delete template against the book's header table and returns the scalar it
            // produces, converted to int. int.MinValue, not 0, marks the case where the header
            // table was never resolved, which keeps that case distinct from an empty table.
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(Resources.Query_CLS_Temporal_Delete, strBookHeaderTable), ConnectionString));
                }
                else
                {
                    return int.MinValue;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_VaciarTempException, ex.Message));
            }
        }

        /// <summary>
        /// Método que obtiene datos para llenar un reporte a través de un DataSet tipado
        /// </summary>
        /// <param name="inicio">Fecha de inicio para el filtro</param>
        /// <param name="final">Fecha de fin para el filtro</param>
        /// <param name="Tipo">Tipo de registro a obtener</param>
        /// <param name="RFC">RFC a filtrar</param>
        /// <returns>DataSet tipado </returns>
        public DataSet CargarReporte(string inicio, string final, string Tipo, string RFC)
        {
            try
            {
                // Dates are sent as text covering whole days. The start date gets its yyyyMMdd
                // form plus midnight and the end date gets 23:59:59.999, so rows from the final
                // day are included. If either date is missing, both parameters become empty
                // strings and the procedure decides how to treat them. Unparseable dates throw
                // from Convert.ToDateTime and end in the catch.
                Hashtable arrSQLParameters = new Hashtable();

                //Validación de valores vacíos en Fechas
                if ((!string.IsNullOrEmpty(inicio) && !string.IsNullOrEmpty(final)))
                {
                    DateTime dtInicio = Convert.ToDateTime(inicio);
                    DateTime dtFinal = Convert.ToDateTime(final);
                    arrSQLParameters.Add("@FechaInicio", dtInicio.ToString("yyyyMMdd 00:00:00.000"));
                    arrSQLParameters.Add("@FechaFin", dtFinal.ToString("yyyyMMdd 23:59:59.999"));
                }
                else
                {
                    arrSQLParameters.Add("@FechaInicio", string.Empty);
                    arrSQLParameters.Add("@FechaFin", string.Empty);
                }
                arrSQLParameters.Add("@Tipo", Tipo);
                arrSQLParameters.Add("@RFC", RFC);

                // Runs the report procedure on the global system connection, not on
                // ConnectionString. The procedure can report its own failures by returning a table
                // with an ERROR column, in which case the first row's text is thrown. An ERROR
                // column with no rows is treated as a normal result and goes on to the annotation
                // step.
                DataTable dt = SqlHelper.GetTableFromStoredProcedure(Resources.Query_StoredProcedure_RPT_PAGOS_ERP, arrSQLParameters, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 3600);
                if (dt != null)
                {
                    if (dt.Columns.Contains("ERROR"))
                    {
                        if (dt.Rows.Count > 0)
                        {
                            throw new Exception(string.Format(Resources.CLS_PagosERP_CargarReporteExceptionEnSP, dt.Rows[0]["ERROR"].ToString()));
                        }
                    }
                }
                // Order matters here. AgregarCamposReporte adds and fills the comparison columns
                // on dt in place, and AgregarSubTablas then splits those same columns into related
                // tables. dt has to be non-null by this point, since both methods dereference it.
                AgregarCamposReporte(ref dt, Tipo);
                return AgregarSubTablas(dt);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ErrorInReporte, ex.Message));
            }
        }

        /// <summary>
        /// Método que obtiene los datos necesarios para el reporte ejecutivo
        /// </summary>
        /// <param name="inicio">Fecha de Inicio</param>
        /// <param name="final">Fecha de Fin</param>
        /// <param name="Conexion">Cadena de conexion</param>
        /// <param name="OrigenSAT">Origen del SAT</param>
        /// <returns>Tabla con datos de reporte</returns>
        public DataTable CargarReporteEjecutivo(string inicio, string final, string Conexion, string OrigenSAT)
        {
            // Both dates are parsed first, so a bad date throws before the global setting is
            // touched. The next statement then assigns Conexion to the process-wide system
            // connection string and never restores it. Every later read of
            // GLOBAL.CONFIG.SystemConnectionString, including CargarReporte, CargarReportePagos
            // and InsertBulk on any instance, will use Conexion, while instances already built
            // keep their own ConnectionString.
            try
            {
                Hashtable arrSQLParameters = new Hashtable();
                DateTime dtInicio = Convert.ToDateTime(inicio);
                DateTime dtFinal = Convert.ToDateTime(final);
                //valor de conexión
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = Conexion;
                // The times are sent as given, including hours, minutes and milliseconds, with a
                // colon before the milliseconds. CargarReporte, by contrast, widens its dates to
                // whole days.
                arrSQLParameters.Add("@FechaInicio", dtInicio.ToString("yyyyMMdd HH:mm:ss:fff"));
                arrSQLParameters.Add("@FechaFin", dtFinal.ToString("yyyyMMdd HH:mm:ss:fff"));
                arrSQLParameters.Add("@OrigenSAT", OrigenSAT);

                DataTable dt = SqlHelper.GetTableFromStoredProcedure(Resources.Query_StoredProcedure_RPT_ERP_PAGOS_EJECUTIVO, arrSQLParameters, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 90000);

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ErrorInReporteEjectuivo_, ex.Message));
            }
        }

        /// <summary>
        /// Método que obtiene los datos necesarios para el reporte ejecutivo resumido anual
        /// </summary>
        /// <param name="Conexion">Cadena de conexion</param>
        /// <param name="anio">Año a filtrar el resumen</param>
        /// <param name="Origen">Origen del comprobante</param>
        /// <returns>Tabla con los datos del reporte</returns>
        public DataTable CargarReporteAnualResumido(string Conexion, string anio, string Origen)
        {
            // As in CargarReporteEjecutivo, Conexion replaces the process-wide system connection
            // string for all later callers, and failures share that method's error resource.
            try
            {
                Hashtable arrSQLParameters = new Hashtable();
                // anio is parsed with Convert.ToInt32, so a null year becomes 0. Non-numeric text
                // throws here, before the global connection string is changed.
                int intAñoReporte = Convert.ToInt32(anio);

                //valor de conexión
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = Conexion;
                arrSQLParameters.Add("@anio", intAñoReporte);
                arrSQLParameters.Add("@Origen", Origen);

                DataTable dt = SqlHelper.GetTableFromStoredProcedure(Resources.Query_StoredProcedure_RPT_ERP_PAGOS_EJECUTIVO_ANUAL_RESUMIDO, arrSQLParameters, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 90000);

                return dt;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ErrorInReporteEjectuivo_, ex.Message));
            }
        }
        /// <summary>
        /// Método que obtiene los datos del reporte de pagos
        /// </summary>
        /// <param name="inicio">Fecha de inicio para el filtro</param>
        /// <param name="final">Fecha de fin para el filtro</param>
        /// <returns>Tabla con los datos del reporte, o null si falta alguna fecha</returns>
        public DataTable CargarReportePagos(string inicio, string final)
        {
            // Returns null without touching the database when either date is missing, so callers
            // have to handle null as well as an empty table. Otherwise both dates are widened to
            // whole days exactly as in CargarReporte. The payments procedure then runs on the
            // global connection, without the timeout argument the other reports pass.
            try
            {
                Hashtable arrSQLParameters = new Hashtable();

                //Validación de valores vacíos en Fechas
                if ((!string.IsNullOrEmpty(inicio) && !string.IsNullOrEmpty(final)))
                {
                    DateTime dtInicio = Convert.ToDateTime(inicio);
                    DateTime dtFinal = Convert.ToDateTime(final);
                    arrSQLParameters.Add("@FechaInicio", dtInicio.ToString(@"yyyyMMdd 00:00:00.000"));
                    arrSQLParameters.Add("@FechaFin", dtFinal.ToString(@"yyyyMMdd 23:59:59.999"));
                    return SqlHelper.GetTableFromStoredProcedure(Resources.Query_StoredProcedure_RPT_PAGOS, arrSQLParameters, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ErrorInReportePagos, ex.Message));
            }
        }

        /// <summary>
        /// Metodo usado para extraer los nuevos Pagos que llegen del SAT
        /// </summary>
        /// <param name="inicio">Fecha de inicio para el filtro</param>
        /// <param name="final">Fecha de fin para el filtro</param>
        /// <returns>Tabla con los pagos, o null si falta alguna fecha</returns>
        public DataTable CargarPagosSAT(string inicio, string final)
        {
            // Same date handling and null result as CargarReportePagos, against a different
            // procedure. Failures reuse the ErrorInReportePagos message, so the two methods cannot
            // be told apart by their error text.
            try
            {
                Hashtable arrSQLParameters = new Hashtable();

                //Validación de valores vacíos en Fechas
                if ((!string.IsNullOrEmpty(inicio) && !string.IsNullOrEmpty(final)))
                {
                    DateTime dtInicio = Convert.ToDateTime(inicio);
                    DateTime dtFinal = Convert.ToDateTime(final);
                    arrSQLParameters.Add("@FechaInicio", dtInicio.ToString(@"yyyyMMdd 00:00:00.000"));
                    arrSQLParameters.Add("@FechaFin", dtFinal.ToString(@"yyyyMMdd 23:59:59.999"));
                    return SqlHelper.GetTableFromStoredProcedure(Resources.Query_StoredProcedure_RPT_PAGOS_AUDITANET, arrSQLParameters, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString);
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ErrorInReportePagos, ex.Message));
            }
        }

        /// <summary>
        /// Annotates every report row with a Resultado text, comment text, and a set of flags
        /// chosen by CompararNumeros. Rows with ERP_Principal set are compared field by field
        /// (UUIDs, currency, paid amount, invoice amount, payment method) and then classified by
        /// days since FechaPago. Other rows are classified as unpaid by days since
        /// FechaFacturacion. dt is changed in place; the ref would allow the table itself to be
        /// replaced, but the method never does that.
        /// </summary>
        private void AgregarCamposReporte(ref DataTable dt, string Tipo)
        {
            try
            {
                // Reloads the configuration and day windows on every call, so edits to the ERP
                // settings take effect at the next report. It has to run before the loop, because
                // the loop indexes arrPlantillas.
                ObtenerConfiguracionReporte();

                string strFilter;
                // Defaults used when no configuration is present. A tolerance of 0 flags any
                // nonzero difference, and DateTime.MinValue as the cutoff means every unpaid
                // invoice is classified as No Pagado.
                decimal decDiferenciaPermitida = 0.0m;
                DateTime dtEntradaVigor = DateTime.MinValue;

                if (ConfigERPInfo != null)
                {
                    decDiferenciaPermitida = ConfigERPInfo.DiferenciaCantidades;
                    dtEntradaVigor = ConfigERPInfo.FechaEntradaVigor;
                }

                // Thirteen columns are added here. A procedure result that already contains one of
                // these names makes Add throw DuplicateNameException. DF_PAGADO and DF_IMPORTE are
                // written below but not added, so they must come from the procedure itself.
                // DF_TIMBRE is added but never filled in this method, so it stays DBNull.
                dt.Columns.Add("Resultado");
                dt.Columns.Add("NoTimbre", typeof(int));
                dt.Columns.Add("TotalComentarios", typeof(int));
                dt.Columns.Add("ProcesoTimbrado", typeof(int));
                dt.Columns.Add("RenglonInvalido", typeof(bool));
                dt.Columns.Add("ERP_NTIM", typeof(bool));
                dt.Columns.Add("ERP_NIMP", typeof(bool));
                dt.Columns.Add("ERP_FRMA", typeof(bool));
                dt.Columns.Add("ERP_UUID", typeof(bool));
                dt.Columns.Add("SAT_NEXS", typeof(bool));
                dt.Columns.Add("SAT_CNCL", typeof(bool));
                dt.Columns.Add("DF_TIMBRE", typeof(bool));
                dt.Columns.Add(Variables.ComparativaERPSAT_Comentarios, typeof(string));

                int i = 0;

                foreach (DataRow dr in dt.Rows)
                {
                    // NoTimbre is a 1-based running position: the first row gets 1 and the tenth
                    // gets 10.
                    dr["NoTimbre"] = ++i;
                    // strFilter collects this row's labels and becomes its Resultado at the end of
                    // the iteration, so it is reset for each row. The branch that follows reads
                    // ERP_Principal with Convert.ToBoolean, so a DBNull there throws and aborts
                    // the whole report.
                    strFilter = string.Empty;

                    //Validación de Fechas
                    if (System.Convert.ToBoolean(dr["ERP_Principal"]))
                    {
                        // Unparseable dates are replaced by a fixed fallback date, so the day
                        // counts below always have a value to work with. Only the cell value
                        // changes, and the parse uses the current culture.
                        if (!DateTime.TryParse(dr["FechaFacturacion"].ToString(), out DateTime objTemp)) { dr["FechaFacturacion"] = System.Convert.ToDateTime("01/01/2000"); }
                        if (!DateTime.TryParse(dr["FechaPago"].ToString(), out objTemp)) { dr["FechaPago"] = System.Convert.ToDateTime("01/01/2000"); }
                        if (!DateTime.TryParse(dr["FechaRegistro"].ToString(), out objTemp)) { dr["FechaRegistro"] = System.Convert.ToDateTime("01/01/2000"); }

                        //Importes Pagado
                        if (dr["ImportePagado"] != System.DBNull.Value && dr["Importe_Pagado_ERP"] != System.DBNull.Value)
                        {
                            var ImportePagado = System.Convert.ToDecimal(dr["ImportePagado"].ToString());
                            var ImportePagadoERP = System.Convert.ToDecimal(dr["Importe_Pagado_ERP"].ToString());
                            // First pass at DF_PAGADO, as the plain absolute difference: 100.50
                            // against 98.00 gives 2.50. The currency branch further down may
                            // overwrite it with the converted difference.
                            dr["DF_PAGADO"] = Math.Abs(ImportePagado - ImportePagadoERP);
                        }
                        //Importes
                        if (dr["ImporteFactura"] != System.DBNull.Value && dr["Importe_Pr"] != System.DBNull.Value)
                        {
                            var Importe = System.Convert.ToDecimal(dr["ImporteFactura"].ToString());
                            var ImporteERP = System.Convert.ToDecimal(dr["Importe_Pr"].ToString());
                            dr["DF_IMPORTE"] = Math.Abs(Importe - ImporteERP);
                        }
                        //Validación uuid
                        if (Tipo == LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.Variables.ORIGENCOMPROBANTE_ERP)
                        {
                            // For the ERP origin, each UUID is compared with its own ERP
                            // counterpart: payment with UUID_Pago_ERP, and invoice with
                            // UUID_Facturacion_ERP. Both sides are trimmed and upper-cased, so
                            // case and padding never count as a difference. Each mismatch adds its
                            // label to strFilter and ERP; to the comments.
                            if (dr["UUIDPago"].ToString().Trim().ToUpper() != dr["UUID_Pago_ERP"].ToString().Trim().ToUpper())
                            {
                                strFilter += "UUID Docto_Pagos, ";
                                // dr[...] is typed object, so += concatenates as strings, and a
                                // DBNull cell contributes an empty string. The result is ERP;
                                // after the first mismatch and ERP;ERP; after two.
                                dr[Variables.ComparativaERPSAT_Comentarios] += "ERP;";
                            }
                            if (dr["UUIDFactura"].ToString().Trim().ToUpper() != dr["UUID_Facturacion_ERP"].ToString().Trim().ToUpper())
                            {
                                strFilter += "UUID Facturacion, ";
                                dr[Variables.ComparativaERPSAT_Comentarios] += "ERP;";
                            }
                        }
                        else
                        {
                            // For every other Tipo the pairs are crossed. The payment UUID is
                            // checked against UUID_Facturacion_ERP and the invoice UUID against
                            // UUID_Pago_ERP, with the same labels as above.
                            if (dr["UUIDPago"].ToString().Trim().ToUpper() != dr["UUID_Facturacion_ERP"].ToString().Trim().ToUpper())
                            {
                                strFilter += "UUID Docto_Pagos, ";
                                dr[Variables.ComparativaERPSAT_Comentarios] += "ERP;";
                            }
                            if (dr["UUIDFactura"].ToString().Trim().ToUpper() != dr["UUID_Pago_ERP"].ToString().Trim().ToUpper())
                            {
                                strFilter += "UUID Facturacion, ";
                                dr[Variables.ComparativaERPSAT_Comentarios] += "ERP;";
                            }
                        }


                        // The currency difference is held in these two variables rather than
                        // written straight away. That lets the paid-amount check below clear it
                        // when the converted amounts agree within tolerance.
                        var MonedaDR = string.Empty;
                        var comentarioMonedaDR = string.Empty;
                        //Validación Moneda
                        if (dr["MonedaDR"].ToString().Trim().ToUpper() != dr["MonedaDR_ERP"].ToString().Trim().ToUpper())
                        {
                            // This test trims and ignores case. The branches below that choose the
                            // converted comparison use plain Equals on the untrimmed text instead.
                            MonedaDR = "Moneda;";
                            comentarioMonedaDR = string.Format("Los campos [{0}] son diferentes a los del SAT, la diferencia del importe puede deberse a esto.", "MonedaDR");
                        }
                        //Validación Importe Pagado
                        if (dr["ImportePagado"].ToString().Trim() != dr["Importe_Pagado_ERP"].ToString().Trim())
                        {
                            // The paid-amount check only starts when the trimmed texts differ. An
                            // empty side adds a label naming which one is missing and skips the
                            // numeric comparison. Texts such as 100 and 100.00 enter this branch
                            // but compare equal as decimals, so they add nothing.
                            if (string.IsNullOrEmpty(dr["ImportePagado"].ToString())) { strFilter += "Importe Pagado SAT, "; }
                            if (string.IsNullOrEmpty(dr["Importe_Pagado_ERP"].ToString())) { strFilter += "Importe Pagado Proveedor, "; }

                            if (!(string.IsNullOrEmpty(dr["ImportePagado"].ToString()) || string.IsNullOrEmpty(dr["Importe_Pagado_ERP"].ToString())))
                            {
                                var ImportePagadoSAT = System.Convert.ToDecimal(dr["ImportePagado"].ToString().Trim());
                                var ImportePagadoERP = System.Convert.ToDecimal(dr["Importe_Pagado_ERP"].ToString().Trim());
                                if (dr["MonedaDR"].ToString().Equals(dr["MonedaDR_ERP"].ToString()) == false)
                                {
                                    // When the currencies differ, each amount is multiplied by its
                                    // own rate before comparing. A missing TC_Registro counts as
                                    // 1.00, and a rate of 0 or less leaves the amount unchanged.
                                    // Example: SAT 100 at TipoCambioDR 17.5 becomes 1750, while
                                    // ERP 1760 without TC_Registro stays 1760, so DF_PAGADO
                                    // becomes 10. An empty TipoCambioDR throws FormatException
                                    // here.
                                    var tasaCambioPagoSAT = System.Convert.ToDecimal(dr["TipoCambioDR"].ToString().Trim());
                                    var tasaCambioPagoERP = string.IsNullOrEmpty(dr["TC_Registro"].ToString()) == true ? 1.00M : System.Convert.ToDecimal(dr["TC_Registro"].ToString().Trim());
                                    var PagadoSAT = tasaCambioPagoSAT > 0.00M ? tasaCambioPagoSAT * ImportePagadoSAT : ImportePagadoSAT;
                                    var PagadoERP = tasaCambioPagoERP > 0.00M ? tasaCambioPagoERP * ImportePagadoERP : ImportePagadoERP;

                                    dr["DF_PAGADO"] = Math.Abs(PagadoSAT - PagadoERP);

                                    // A difference is flagged only when it strictly exceeds the
                                    // tolerance. With DiferenciaCantidades at 10, the example
                                    // above is within tolerance; at 5, it adds Importe Pagado; and
                                    // the long explanatory comment.
                                    if (PagadoSAT != PagadoERP && decDiferenciaPermitida < Math.Abs(PagadoSAT - PagadoERP))
                                    {
                                        strFilter += "Importe Pagado;";
                                        dr[Variables.ComparativaERPSAT_Comentarios] += string.Format(@"ERP; La diferencia no se encuentra dentro de los parámetros establecidos en las Configuraciones ERP. El Importe Pagado en {0} depende de 2 factores:
1.) {0} y {0}ERP 
2.) TipoCambio-TipoCambioDR.", "ImportePagado");
                                    }
                                    else
                                    {
                                        // Amounts that agree after conversion cancel the held-back
                                        // currency flag. A row whose only differences are currency
                                        // and rate therefore ends with no label from either check.
                                        MonedaDR = string.Empty;
                                        comentarioMonedaDR = string.Empty;
                                    }

                                }
                                else
                                {
                                    // Same currency: the raw amounts are compared with the same
                                    // strict tolerance rule, and the held-back currency flag is
                                    // left alone.
                                    if (ImportePagadoSAT != ImportePagadoERP && decDiferenciaPermitida < Math.Abs(ImportePagadoSAT - ImportePagadoERP))
                                    {
                                        strFilter += "Importe Pagado;";
                                        dr[Variables.ComparativaERPSAT_Comentarios] += string.Format(@"ERP; La diferencia no se encuentra dentro de los parámetros establecidos en las Configuraciones ERP. El Importe Pagado en {0} depende de 2 factores:
1.) {0} y {0}ERP 
2.) TipoCambio-TipoCambioDR.", "ImportePagado");
                                    }
                                }
                            }
                        }
                        // The held-back currency label and comment are appended only now, after
                        // the paid-amount check has had its chance to clear them. Both are empty
                        // when the currencies matched.
                        strFilter += MonedaDR;
                        dr[Variables.ComparativaERPSAT_Comentarios] += comentarioMonedaDR;
                        //Validación Importe
                        if (dr["ImporteFactura"].ToString().Trim() != dr["Importe_Pr"].ToString().Trim())
                        {
                            // The invoice-amount check mirrors the paid-amount one, with three
                            // differences. It needs both values present and ImporteFactura above
                            // 0, and an empty side adds no label. It never overwrites DF_IMPORTE.
                            // It never clears the currency flag. Its label is
                            // Variables.FiltIMPORTE.
                            if (!(string.IsNullOrEmpty(dr["ImporteFactura"].ToString()) || string.IsNullOrEmpty(dr["Importe_Pr"].ToString())) && System.Convert.ToDecimal(dr["ImporteFactura"].ToString()) > 0.00M)
                            {
                                var ImporteMonedaSAT = System.Convert.ToDecimal(dr["ImporteFactura"].ToString().Trim());
                                var ImporteMonedaERP = System.Convert.ToDecimal(dr["Importe_Pr"].ToString().Trim());
                                if (dr["MonedaDR"].ToString().Equals(dr["MonedaDR_ERP"].ToString()) == false)
                                {
                                    var tasaCambioSAT = System.Convert.ToDecimal(dr["TipoCambioDR"].ToString().Trim());
                                    var tasaCambioERP = string.IsNullOrEmpty(dr["TC_Registro"].ToString()) == true ? 1.00M : System.Convert.ToDecimal(dr["TC_Registro"].ToString().Trim());
                                    var MontoSAT = tasaCambioSAT > 0.00M ? tasaCambioSAT * ImporteMonedaSAT : ImporteMonedaSAT;
                                    var MontoERP = tasaCambioERP > 0.00M ? tasaCambioERP * ImporteMonedaERP : ImporteMonedaERP;

                                    if (MontoSAT != MontoERP && decDiferenciaPermitida < Math.Abs(MontoSAT - MontoERP))
                                    {
                                        strFilter += Variables.FiltIMPORTE;
                                        dr[Variables.ComparativaERPSAT_Comentarios] += string.Format(@"ERP; La diferencia no se encuentra dentro de los parámetros establecidos en las Configuraciones ERP. El Importe Pagado en {0} depende de 2 factores:
1.) {0} y {0}ERP 
2.) TipoCambio-TipoCambioDR.", "ImporteFactura");
                                    }
                                }
                                else
                                {
                                    if (ImporteMonedaSAT != ImporteMonedaERP && decDiferenciaPermitida < Math.Abs(ImporteMonedaSAT - ImporteMonedaERP))
                                    {
                                        strFilter += Variables.FiltIMPORTE;
                                        dr[Variables.ComparativaERPSAT_Comentarios] += string.Format(@"ERP; La diferencia no se encuentra dentro de los parámetros establecidos en las Configuraciones ERP. El Importe Pagado en {0} depende de 2 factores:
1.) {0} y {0}ERP 
2.) TipoCambio-TipoCambioDR.", "ImporteFactura");
                                    }

                                }
                            }


                        }

                        //Validación Método de Pago
                        if (dr[Variables.ComparativaERPSAT_FormaPago].ToString() != string.Empty && dr["MetodoPago_ERP"].ToString() != string.Empty)
                        {
                            // Checked only when both the FormaPago comparison column and
                            // MetodoPago_ERP hold text, and a blank MetodoPago counts as PUE. The
                            // comparison trims but is case-sensitive, and a mismatch adds
                            // Variables.FiltFORMAPAGO.
                            string varMetodoPago = "PUE";
                            if (dr["MetodoPago"].ToString().Trim() != string.Empty)
                            {
                                varMetodoPago = dr["MetodoPago"].ToString().Trim();
                            }
                            if (varMetodoPago != dr["MetodoPago_ERP"].ToString().Trim())
                            {
                                strFilter += Variables.FiltFORMAPAGO;
                                dr[Variables.ComparativaERPSAT_Comentarios] += string.Format("ERP; La diferencia debería calcularse en {0}, En este caso debemos validar lo capturado en el ERP, " +
                                        "sino calcula a través de {0}.", "MetodoPago");
                            }
                        }

                        // Any label collected so far means the row has differences, and the age of
                        // the payment then picks its class. The window in arrPlantillas[4] holds
                        // when DiasMinimo <= days and either days <= DiasMaximo or DiasMaximo is
                        // 0, meaning no upper bound. Example: a window of {30, 0} and a payment 45
                        // days old gives class 5; a window of {0, 15} and 20 days gives class 2.
                        if (!string.IsNullOrEmpty(strFilter))
                        {
                            var dtFecha = System.Convert.ToDateTime(dr["FechaPago"].ToString());
                            // Days are whole days between today's midnight and the payment date,
                            // truncated. A payment dated in the future gives a negative count,
                            // which falls outside any window whose minimum is 0 or more.
                            var timeSpan = DateTime.Today - dtFecha;
                            var diferenciaDias = (int)timeSpan.Days;
                            if (diferenciaDias >= arrPlantillas[4][0] && (diferenciaDias <= arrPlantillas[4][1] || arrPlantillas[4][1] == 0))
                            {
                                CompararNumeros(dr, 5);
                            }
                            else
                            {
                                CompararNumeros(dr, 2);
                            }
                        }
                        else
                        {
                            // With no differences so far, the invoice UUID is still compared with
                            // the column named by Variables.ComparativaERPSAT_FormaPago, trimmed
                            // and ignoring case. Only when that also matches is the row labelled
                            // Pago Completo and given class 0, which CompararNumeros leaves at its
                            // defaults.
                            if (dr["UUIDFactura"].ToString().Trim().ToUpper().Equals(dr[Variables.ComparativaERPSAT_FormaPago].ToString().Trim().ToUpper()) == false)
                            {
                                strFilter += "Documento de Pago;";
                                dr[Variables.ComparativaERPSAT_Comentarios] += string.Format("<<Inconsistencia: {0}>>", "UUIDFactura");
                            }
                            if (string.IsNullOrEmpty(strFilter))
                            {
                                strFilter = "Pago Completo";
                                CompararNumeros(dr, 0);
                            }
                            else
                            {
                                // Here the only label is the document-of-payment one. The window
                                // in arrPlantillas[5] chooses class 6 inside it and class 3
                                // outside it, with the same bound rules as above.
                                var dtFecha = System.Convert.ToDateTime(dr["FechaPago"].ToString());
                                var timeSpan = DateTime.Today - dtFecha;
                                var diferenciaDias = (int)timeSpan.Days;
                                if (diferenciaDias >= arrPlantillas[5][0] && (diferenciaDias <= arrPlantillas[5][1] || arrPlantillas[5][1] == 0))
                                {
                                    CompararNumeros(dr, 6);
                                }
                                else
                                {
                                    CompararNumeros(dr, 3);
                                }
                            }
                        }
                    }
                    else
                    {
                        // Rows without ERP_Principal are unpaid invoices. FechaFacturacion is
                        // parsed with Convert.ToDateTime, so unlike in the ERP branch an
                        // unparseable date throws instead of being replaced. With no cutoff
                        // configured (MinValue), or an invoice dated on or after the cutoff, the
                        // row is No Pagado, and window 3 picks class 4 inside or class 1 outside.
                        // Earlier invoices get class 999.
                        var dtFechaFacturacion = System.Convert.ToDateTime(dr["FechaFacturacion"].ToString());
                        if (dtEntradaVigor == DateTime.MinValue || dtFechaFacturacion >= dtEntradaVigor)
                        {
                            strFilter = "No Pagado";
                            var timeSpan = DateTime.Today - dtFechaFacturacion;
                            var diferenciaDias = (int)timeSpan.Days;
                            if (diferenciaDias >= arrPlantillas[3][0] && (diferenciaDias <= arrPlantillas[3][1] || arrPlantillas[3][1] == 0))
                            {
                                CompararNumeros(dr, 4);
                            }
                            else
                            {
                                CompararNumeros(dr, 1);
                            }
                        }
                        else
                        {
                            strFilter = "Facturación Anterior a Fecha Entrada Vigor";
                            CompararNumeros(dr, 999);
                        }

                        // A non-empty TProveedorERP forces TotalComentarios back to 1 after
                        // CompararNumeros has set it. It also appends a warning when the payment
                        // UUID is empty, or else when the invoice UUID is empty; the text is added
                        // only once, even when both are missing.
                        if (dr["TProveedorERP"] != System.DBNull.Value && string.IsNullOrEmpty(dr["TProveedorERP"].ToString()) == false)
                        {
                            dr["TotalComentarios"] = 1;
                            if (dr["UUIDPago"] == System.DBNull.Value || string.IsNullOrEmpty(dr["UUIDPago"].ToString()))
                            {
                                strFilter += "<<No se puede Timbrar una factura con el Pago aplicado>>";
                            }
                            else if (dr["UUIDFactura"] == System.DBNull.Value || string.IsNullOrEmpty(dr["UUIDFactura"].ToString()))
                            {
                                strFilter += "<<No se puede Timbrar una factura con el Pago aplicado>>";
                            }
                        }
                    }

                    // Resultado receives every label gathered for the row, in the order the checks
                    // ran; for example, UUID Facturacion, Importe Pagado;Moneda;.
                    dr["Resultado"] = strFilter;
                }
            }
            catch (Exception ex)
            {
                // Any failure in one row aborts the whole annotation. Rows already processed keep
                // their new values, since dt is edited in place, but CargarReporte rethrows, so
                // the partial table is never returned.
                throw new Exception(string.Format(Resources.CLS_PagosERP_AgregarCamposReporteException, ex.Message));
            }
        }

        /// <summary>
        /// Builds a three-table DataSet from the annotated report: an untouched copy of everything,
        /// a distinct list of the remaining non-ERP columns, and the ERP-side columns, related by
        /// payment document number. ListaColumnasERP decides which side a column belongs to; names
        /// in that list that the report lacks are ignored, because the loop walks the existing
        /// columns. The caller's dt loses its ERP columns in the process.
        /// </summary>
        private DataSet AgregarSubTablas(DataTable dt)
        {
            try
            {
                DataSet ds = new DataSet();
                // The full copy is taken before any column is removed, so table 0 keeps every
                // column.
                ds.Tables.Add(dt.Copy());
                // Renaming now frees the original table name. dtErp is a copy carrying that same
                // name, and DataSet table names have to be unique when it is added below.
                ds.Tables[0].TableName = Resources.TablaPrincipal;
                DataTable dtErp = dt.Copy();
                List<string> ListaColumnasERP = new List<string> { "SerieFactura", "FolioFactura", "UUIDFactura", "MonedaDR", "TipoCambioDR", "Parcialidad", "Departamento", "ReferenciaERP", "FechaRegistro", "FechaFacturacion", "ImporteFactura", "ImportePagado", "SaldoFactura", Variables.ComparativaERPSAT_FormaPago, "MonedaDR_ERP", "Importe_Pagado_ERP", "Importe_Pr", "DF_IMPORTE", "DF_PAGADO", "Resultado", Variables.ComparativaERPSAT_Comentarios, "MetodoPago", "MetodoPago_ERP" };
                System.Data.DataColumn[] arrColumns = new System.Data.DataColumn[dt.Columns.Count];
                // Columns are copied into an array first, because removing from dt.Columns while
                // enumerating that same collection would throw.
                dt.Columns.CopyTo(arrColumns, 0);
                foreach (DataColumn dc in arrColumns)
                {
                    if (ListaColumnasERP.Contains(dc.ColumnName))
                    {
                        // Resultado and the comparison comments stay in dt even though they are
                        // listed. The document number and Comentarios stay in dtErp, which keeps
                        // the relation column present on both sides.
                        if (dc.ColumnName != "Resultado" && dc.ColumnName != Variables.ComparativaERPSAT_Comentarios)
                        {
                            dt.Columns.Remove(dc.ColumnName);
                        }
                    }
                    else
                    {
                        if (dc.ColumnName != Variables.ComparativaERPSAT_NoDocPago && dc.ColumnName != "Comentarios")
                        {
                            dtErp.Columns.Remove(dc.ColumnName);
                        }
                    }
                }
                // ToTable with distinct set to true keeps one row per unique combination of the
                // remaining columns. Because Resultado is among them, rows that differ only in
                // their result stay separate.
                ds.Tables.Add(dt.DefaultView.ToTable(Resources.SubSQL, true, dt.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToArray()));
                ds.Tables.Add(dtErp);
                ds.Tables[1].TableName = Resources.SubSQL;
                ds.Tables[2].TableName = Resources.SubErp;
                // The relation links SubSQL to SubErp on the document-number column. Passing false
                // skips constraints, so the parent column need not be unique and child rows
                // without a parent are accepted.
                ds.Relations.Add(new System.Data.DataRelation("ERP", ds.Tables[1].Columns[Variables.ComparativaERPSAT_NoDocPago], ds.Tables[2].Columns[Variables.ComparativaERPSAT_NoDocPago], false));

                return ds;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_AgregarSubTablasException, ex.Message));
            }
        }

        /// <summary>
        /// Removes duplicate rows from the comparison table by grouping on twenty columns and
        /// keeping only the keys, then turns the anonymous result back into a DataTable.
        /// Field&lt;T&gt; fixes each column's expected type. The double and DateTime fields throw
        /// on DBNull or on a different stored type, while the string fields read DBNull as null.
        /// </summary>
        private DataTable dow(DataTable dt)
        {
            try
            {
                var rows = from p in dt.AsEnumerable()
                           group p by new
                           {
                               SerieFact = p.Field<string>(Variables.ComparativaERPSAT_SerieFactura),
                               FolioFact = p.Field<string>(Variables.ComparativaERPSAT_FolioFactura),
                               UUIDFacturacion = p.Field<string>(Variables.ComparativaERPSAT_UUIDFactura),
                               MonedaDR = p.Field<string>(Variables.ComparativaERPSAT_MonedaDR),
                               TipoCambioDR = p.Field<string>(Variables.ComparativaERPSAT_TipoCambioDR),
                               Parcialidad = p.Field<string>(Variables.ComparativaERPSAT_Parcialidad),
                               Departamento = p.Field<string>(Variables.ComparativaERPSAT_Departamento),
                               ReferenciaERP = p.Field<string>(Variables.ComparativaERPSAT_ReferenciaERP),
                               FechaRegistro = p.Field<DateTime>(Variables.ComparativaERPSAT_FechaRegistro),
                               FechaFacturacion = p.Field<string>(Variables.ComparativaERPSAT_FechaFacturacion),
                               ImporteFactura = p.Field<double>(Variables.ComparativaERPSAT_ImporteFactura),
                               PagadoProveedorERP = p.Field<double>(Variables.Filt_PagadoProveedorERP),
                               SaldoFactura = p.Field<double>(Variables.ComparativaERPSAT_SaldoFactura),
                               MonedaDR_ERP = p.Field<string>(Variables.ComparativaERPSAT_MonedaDR_ERP),
                               Importes = p.Field<double>(Variables.ComparativaERPSAT_Importes),
                               ImportePagado = p.Field<double>(Variables.ComparativaERPSAT_ImportePagado),
                               ImporteProveedorERP = p.Field<double>(Variables.Filt_ImporteProveedorERP),
                               PagadoProveedorERPFinal = p.Field<double>(Variables.ComparativaERPSAT_Pagado),
                               Compracaratenlistado_ERP = p.Field<string>(Variables.Compracaratenlistado_ERP),
                               Compracaratenlistado_ERP_Metodo_Pago = p.Field<string>(Variables.Compracaratenlistado_ERP_Metodo_Pago)
                           } into vaGrupo
                           select new
                           {
                               vaGrupo.Key.SerieFact,
                               vaGrupo.Key.FolioFact,
                               vaGrupo.Key.UUIDFacturacion,
                               vaGrupo.Key.MonedaDR,
                               vaGrupo.Key.TipoCambioDR,
                               vaGrupo.Key.Parcialidad,
                               vaGrupo.Key.Departamento,
                               vaGrupo.Key.ReferenciaERP,
                               vaGrupo.Key.FechaRegistro,
                               vaGrupo.Key.FechaFacturacion,
                               vaGrupo.Key.ImporteFactura,
                               vaGrupo.Key.PagadoProveedorERP,
                               vaGrupo.Key.SaldoFactura,
                               vaGrupo.Key.MonedaDR_ERP,
                               vaGrupo.Key.Importes,
                               vaGrupo.Key.ImportePagado,
                               vaGrupo.Key.ImporteProveedorERP,
                               vaGrupo.Key.PagadoProveedorERPFinal,
                               vaGrupo.Key.Compracaratenlistado_ERP,
                               vaGrupo.Key.Compracaratenlistado_ERP_Metodo_Pago
                           };

                return ConvertToDataTable(rows);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_docParaDataTableException, ex.Message));
            }
        }

        /// <summary>
        /// Uses reflection over TSource's public properties: one column per property, named and
        /// typed after it, and one row per item with values taken in the same property order, so
        /// column order and value order always agree. The input is fully materialised with ToList
        /// before any rows are added.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> data)
        {

            var model = new { dt = new DataTable(), props = typeof(TSource).GetProperties() };

            model.dt.Columns.AddRange(model.props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());

            data.ToList().ForEach(
                i => model.dt.Rows.Add(model.props.Select(p => p.GetValue(i, null)).ToArray())
            );

            return model.dt;
        }

        /// <summary>
        /// Loads the first ERP configuration and rebuilds arrPlantillas from its templates; a
        /// template with 30 and 0 becomes {30, 0}. Any failure here, including a null
        /// configuration, is replaced by one fixed resource message, and the original exception is
        /// dropped.
        /// </summary>
        private void ObtenerConfiguracionReporte()
        {
            try
            {
                ConfigERPInfo = new ErpConfigRepository().GetFirstConfig();
                // A configuration with no templates yields an empty array, which makes
                // AgregarCamposReporte fail at its first window lookup.
                arrPlantillas = new int[ConfigERPInfo.Plantillas.Count][];
                for (int i = 0; i < ConfigERPInfo.Plantillas.Count; i++)
                {
                    arrPlantillas[i] = new[] { ConfigERPInfo.Plantillas[i].DiasMinimo, ConfigERPInfo.Plantillas[i].DiasMaximo };
                }
            }
            catch (Exception)
            {
                throw new Exception(Resources.CLS_PagosERP_ObtenerConfiguracionReporteException);
            }
        }

        /// <summary>
        /// Maps a class number to the flag columns. Everything is first reset to false, with
        /// TotalComentarios and ProcesoTimbrado at 1, so class 0 and any unlisted number keep those
        /// defaults. Classes 1 to 6 each raise one flag (ERP_NTIM, ERP_NIMP, ERP_FRMA, ERP_UUID,
        /// SAT_NEXS, SAT_CNCL), mark the row invalid and set ProcesoTimbrado to 0; classes 1 and 4
        /// also set TotalComentarios to 0. Class 999 raises no flag but zeroes both counters.
        /// </summary>
        private void CompararNumeros(DataRow dr, Int32 i)
        {
            dr["ERP_NTIM"] = false;
            dr["ERP_NIMP"] = false;
            dr["ERP_FRMA"] = false;
            dr["ERP_UUID"] = false;
            dr["SAT_NEXS"] = false;
            dr["SAT_CNCL"] = false;
            dr["RenglonInvalido"] = false;
            dr["TotalComentarios"] = 1;
            dr["ProcesoTimbrado"] = 1;
            switch (i)
            {
                case 1:
                    dr["ERP_NTIM"] = true;
                    dr["RenglonInvalido"] = true;
                    dr["TotalComentarios"] = 0;
                    dr["ProcesoTimbrado"] = 0;
                    break;
                case 2:
                    dr["ERP_NIMP"] = true;
                    dr["RenglonInvalido"] = true;
                    dr["TotalComentarios"] = 1;
                    dr["ProcesoTimbrado"] = 0;
                    break;
                case 3:
                    dr["ERP_FRMA"] = true;
                    dr["RenglonInvalido"] = true;
                    dr["TotalComentarios"] = 1;
                    dr["ProcesoTimbrado"] = 0;
                    break;
                case 4:
                    dr["ERP_UUID"] = true;
                    dr["RenglonInvalido"] = true;
                    dr["TotalComentarios"] = 0;
                    dr["ProcesoTimbrado"] = 0;
                    break;
                case 5:
                    dr["SAT_NEXS"] = true;
                    dr["RenglonInvalido"] = true;
                    dr["TotalComentarios"] = 1;
                    dr["ProcesoTimbrado"] = 0;
                    break;
                case 6:
                    dr["SAT_CNCL"] = true;
                    dr["RenglonInvalido"] = true;
                    dr["TotalComentarios"] = 1;
                    dr["ProcesoTimbrado"] = 0;
                    break;
                case 999:
                    dr["TotalComentarios"] = 0;
                    dr["ProcesoTimbrado"] = 0;
                    break;
            }
        }



        #endregion
        #region Acciones con la base de datos

        /// <summary>
        ///     Metodo usado para crear o actualizar el procedimiento del reporte de pagos ERP
        /// </summary>        
        public void VerifyDefaultStored()
        {            
            // Creates the report procedure when it is absent. When it is present, the same script
            // runs after every occurrence of Variables.CREATE_PROCEDURE is replaced with
            // Variables.ALTER_TABLE, so the script must contain that constant's exact text. Both
            // paths execute on ConnectionString.
            if (!VerifyDefaultStoredExcute(Resources.Query_StoredProcedure_RPT_PAGOS_ERP))
            {
                SqlHelper.ExecuteNonQuery(Resources.usp_RPT_PAGOS_ERP.ToString(), ConnectionString);
            }
            else
            {
                SqlHelper.ExecuteNonQuery(Resources.usp_RPT_PAGOS_ERP.ToString().Replace(Variables.CREATE_PROCEDURE, Variables.ALTER_TABLE), ConnectionString);
            }            
        }

        /// <summary>
        /// Método encargado de crear o actualizar el procedimiento de la comparativa de pagos
        /// </summary>        
        public void VerifyStoredProcedureComparativa()
        {
            // Same create-or-replace pattern for the comparison procedure. The existence check
            // uses the name in Query_StoredProcedure, so that name has to match the one the script
            // creates, or every run takes the create path.
            if (!VerifyDefaultStoredExcute(Resources.Query_StoredProcedure))
            {
                SqlHelper.ExecuteNonQuery(Resources.usp_RPT_PAGOSERP_AUDITANET.ToString(), ConnectionString);
            }
            else
            {
                SqlHelper.ExecuteNonQuery(Resources.usp_RPT_PAGOSERP_AUDITANET.ToString().Replace(Variables.CREATE_PROCEDURE, Variables.ALTER_TABLE), ConnectionString);
            }
        }

        /// <summary>
        /// Método encargado de crear o actualizar el procedimiento de los pagos del SAT
        /// </summary>
        public void VerifyStoredProcedurePagosSAT()
        {
            // Same pattern for the SAT payments procedure, keyed on Query_StoredProcedureSAT.
            if (!VerifyDefaultStoredExcute(Resources.Query_StoredProcedureSAT))
            {
                SqlHelper.ExecuteNonQuery(Resources.usp_RPT_PAGOS_AUDITANET.ToString(), ConnectionString);
            }
            else
            {
                SqlHelper.ExecuteNonQuery(Resources.usp_RPT_PAGOS_AUDITANET.ToString().Replace(Variables.CREATE_PROCEDURE, Variables.ALTER_TABLE), ConnectionString);
            }
        }

        /// <summary>
        /// Metodo usado para conocer si existe un procedimiento en la base de datos de los pagos
        /// </summary>
        /// <param name="sProcedureName">Nombre del procedimiento</param>
        /// <returns>true o false indicando si existe el procedimiento.</returns>
        private bool VerifyDefaultStoredExcute(string sProcedureName)
        {
            // Assembles a count query from resource fragments, each ending in a line break, with
            // the procedure name placed twice: once straight after the count fragment, and once
            // between the two apostrophe fragments. The scalar goes through Convert.ToBoolean, so
            // a count of 0 means absent and any other count means present. Failures are rethrown
            // as a new Exception carrying only the message, which loses the type and stack.
            try
            {
                StringBuilder sbQuery = new StringBuilder();
                sbQuery.AppendLine(Resources.SELECT_COUNT_ASTERICS + sProcedureName + Resources.FROM_SYS_PROCEDURES);
                sbQuery.AppendLine(Resources.WHERE_NAME_EQUAL);
                sbQuery.AppendLine(Resources.APOSTROPHE);
                sbQuery.AppendLine(sProcedureName);
                sbQuery.AppendLine(Resources.APOSTROPHE);
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(sbQuery.ToString(), ConnectionString));                
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Método encargado de crear o actualizar el procedimiento de los pagos no emitidos
        /// </summary>        
        public void VerifyStoredProcedurePagosERPNoEmitidos()
        {
            // Builds the script once and replaces Variables.CREATE_PROCEDURE with
            // Variables.ALTER_TABLE only when the procedure already exists, then runs it. The
            // outcome matches the if/else form above, with a single ExecuteNonQuery.
            string sScript = Resources.usp_RPT_PAGOSERP_NOEMITIDOS_AUDITANET.ToString();
            if (VerifyDefaultStoredExcute(Resources.Query_StoredProcedureNOEMITIDOS))
            {
                sScript = sScript.Replace(Variables.CREATE_PROCEDURE, Variables.ALTER_TABLE);
            }
            SqlHelper.ExecuteNonQuery(sScript, ConnectionString);
        }

        /// <summary>
        /// Método encargado de crear o actualizar el procedimiento del resumen anual de pagos
        /// </summary>
        public void VerifyStoredProcedureResumidoAnualPagos()
        {
            // Same pattern for the yearly summary procedure. This resource is already a string, so
            // no ToString is applied.
            string sScript = Resources.usp_RPT_REPORTERESUMIDOANUALPAGOS;
            if (VerifyDefaultStoredExcute(Resources.Query_StoredProcedureRESUMIDOANUAL))
            {
                sScript = sScript.Replace(Variables.CREATE_PROCEDURE, Variables.ALTER_TABLE);
            }
            SqlHelper.ExecuteNonQuery(sScript, ConnectionString);
        }

        /// <summary>
        /// Método encargado de crear o actualizar el procedimiento de las facturas no emitidas complementarias
        /// </summary>
        public void VerifyStoredProcedureFacturasERPNoEmitidosComplementarios()
        {
            // Same pattern, keyed on StoredProcedureFacturasERPNoEmitidosComplementariosName,
            // which has to match the name inside the script.
            string sScript = Resources.usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS.ToString();
            if (VerifyDefaultStoredExcute(Resources.StoredProcedureFacturasERPNoEmitidosComplementariosName))
            {
                sScript = sScript.Replace(Variables.CREATE_PROCEDURE, Variables.ALTER_TABLE);
            }
            SqlHelper.ExecuteNonQuery(sScript, ConnectionString);
        }

        /// <summary>
        /// Método encargado de crear o actualizar el procedimiento del reporte ejecutivo de pagos
        /// </summary>
        public void VerifyStoredProcedureERPPagosEjecutivo()
        {
            // Same pattern for the executive report procedure that CargarReporteEjecutivo runs,
            // keyed on Query_StoredProcedureERPEjecutivo.
            string sScript = Resources.usp_RPT_ERPPAGOSEJECUTIVO.ToString();
            if (VerifyDefaultStoredExcute(Resources.Query_StoredProcedureERPEjecutivo))
            {
                sScript = sScript.Replace(Variables.CREATE_PROCEDURE, Variables.ALTER_TABLE);
            }
            SqlHelper.ExecuteNonQuery(sScript, ConnectionString);
        }

        /// <summary>
        /// Carga el Reporte de Pagos Para hacer la validación entre Pago timbrado
        /// </summary>
        /// <param name="FechaInicio">Fecha de inicio</param>
        /// <param name="FechaFin">Fecha de fin</param>
        /// <param name="Tipo">Tipo de registro a obtener</param>
        /// <returns>Tabla con los pagos no timbrados</returns>
        public DataTable CargarReportePagosNoTimbrados(string FechaInicio, string FechaFin, string Tipo)
        {
            try
            {
                // Unlike the other reports, the dates are passed as the caller's raw strings, with
                // no parsing and no whole-day widening, so their format is whatever the procedure
                // accepts. Empty strings pass through unchanged. The procedure name is
                // Query_StoredProcedureNOEMITIDOS, the same one
                // VerifyStoredProcedurePagosERPNoEmitidos checks for.
                Hashtable arrSQLParameters = new Hashtable();
                arrSQLParameters.Add("@FechaInicio", FechaInicio);
                arrSQLParameters.Add("@FechaFin", FechaFin);
                arrSQLParameters.Add("@Tipo", Tipo);

                return SqlHelper.GetTableFromStoredProcedure(Resources.Query_StoredProcedureNOEMITIDOS, arrSQLParameters, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, 3600);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ErrorInReportePagos, ex.Message));
            }
        }
        /// <summary>
        /// Inserción masiva de pagoERP mediante CALLBACK
        /// </summary>
        /// <param name="TablaTemporal">Tabla temporal que contiene los datos necesarios para la inserción masiva</param>
        /// <param name="tipo">Tipo de pagos a conciliar</param>
        public int ImportBulkERP(DataTable TablaTemporal, string tipo)
        {
            // Order of work: announce progress, then let ProcesarPagosERP remove earlier copies of
            // the incoming documents and clear reconciled payments of this tipo, then rebuild each
            // kept row in the book's schema and bulk-load in batches. CallBack has to be set
            // first, since the very first statement uses it.
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = Resources.CLS_PagoErp_Clean_ConTem
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = Resources.CLS_PagosERP_Casting_Step,
                    MssgGral = Resources.CLS_PagosERP_Casting_Message
                });

                ProcesarPagosERP(CallBack, TablaTemporal, tipo);
                int iSaved = 0;
                int iCounter = 0;
                CLS_gMaestraSAT_DAL clsFolio;
                int iInvalidInfo = 0;
                clsFolio = new CLS_gMaestraSAT_DAL();
                // Starting Id for the first batch. InsertarBookPagoERP gives row n of a batch the
                // Id FolioSAT + n, so with a folio of 41 the first batch uses 41, 42 and so on.
                FolioSAT = clsFolio.GetFolioOnly(CLS_PagosERP_DAL.BookName);
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL bpBusinessSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                // dtSAT is an empty table with the header table's columns, reused for every batch:
                // rows are added, bulk-copied, then cleared.
                DataTable dtSAT = bpBusinessSAT.GetTableSchema(CLS_PagosERP_DAL.BookName, Variables.Filt_TableSchema);
                iSaved = 0;
                // A flush happens after every 1000 kept rows. With 2500 rows and none skipped,
                // flushes occur at the 1000th, 2000th and 2500th row, and the last batch holds
                // 500.
                int iLimitSave = 1000;
                foreach (DataRow dr in TablaTemporal.Rows)
                {
                    if (iSaved < iLimitSave)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = Resources.CLS_PagosERP_Casting_Step,
                            MssgGral = Resources.CLS_PagosERP_Casting_Message,
                            MssgDet = string.Format(Variables.CLS_PagosERP_InsertBulkPagos, iCounter, TablaTemporal.Rows.Count)
                        });

                        bool omitir = false;
                        // has_error is read with Convert.ToBoolean(object), so the column must
                        // exist and hold a boolean or True/False text; DBNull throws. A flagged
                        // row is counted as invalid but still imported, unless its error text
                        // contains one of the two Cryptography.Variables markers, in which case it
                        // is skipped.
                        if (System.Convert.ToBoolean(dr["has_error"]))
                        {
                            iInvalidInfo++;
                            if (dr[PagosErpFieldNames.CLS_PagosERP_Errors].ToString().Contains(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.CHKNET_CFDI_VALIDACION_NOCANCELADO) ||
                                dr[PagosErpFieldNames.CLS_PagosERP_Errors].ToString().Contains(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.CHKNET_CFDI_GENERAL_ERROR))
                            {
                                omitir = true;
                            }
                        }
                        if (!omitir)
                        {
                            System.Threading.Thread.Sleep(1);
                            InsertarBookPagoERP(ref dtSAT, dr, iSaved);
                            iSaved++;
                        }
                    }
                    // The flush test sits outside the kept-row block, so the final row triggers
                    // the last flush even when it was skipped. If nothing was kept since the
                    // previous flush, an empty batch is written. FolioSAT is set to the batch size
                    // for GetFolio, then reread from the folio table to number the next batch.
                    if (iSaved == iLimitSave || TablaTemporal.Rows.Count == iCounter + 1)
                    {
                        FolioSAT = iSaved;
                        clsFolio.GetFolio(CLS_PagosERP_DAL.BookName, FolioSAT);
                        FolioSAT = clsFolio.GetFolioOnly(CLS_PagosERP_DAL.BookName);
                        InsertBulk(dtSAT);
                        // Clear removes the rows but keeps the columns, so the next batch starts
                        // from the same layout.
                        dtSAT.Clear();
                        iSaved = 0;
                    }
                    iCounter++;
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = Resources.CLS_PagosERP_DisponibleVistaSQLStep
                });
                // iCounter counts every row read, skipped ones included. An empty TablaTemporal
                // returns 0 without any flush.
                return iCounter;
            }
            catch (Exception ex)
            {
                // The message is written to the error log file before the rethrow, so it is
                // recorded even if the caller discards the wrapped exception.
                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(Variables.CFDI_ERROR_LOG, ex.Message);
                throw new Exception(string.Format(Resources.CLS_PagosERP_ImportBulkERPException, ex.Message));
            }
        }

        /// <summary>
        /// Inserción masiva de pagoERP mediante CALLBACK, borrando antes los pagos ya existentes por su Id
        /// </summary>
        /// <param name="TablaTemporal">Tabla temporal que contiene los datos necesarios para la inserción masiva</param>
        /// <param name="tipo">Tipo de pagos a conciliar</param>
        public int ImportBulkERPOfSQL(DataTable TablaTemporal, string tipo)
        {
            // Same batching, skipping and numbering as ImportBulkERP. The difference is the
            // clean-up step: ProcesarPagosERPSql deletes earlier rows by the book Ids it finds for
            // each incoming row, rather than by document number.
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = Resources.CLS_PagoErp_Clean_ConTem
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = Resources.CLS_PagosERP_Casting_Step,
                    MssgGral = Resources.CLS_PagosERP_Casting_Message
                });

                ProcesarPagosERPSql(CallBack, TablaTemporal, tipo);
                int iSaved = 0;
                int iCounter = 0;
                CLS_gMaestraSAT_DAL clsFolio;
                int iInvalidInfo = 0;
                clsFolio = new CLS_gMaestraSAT_DAL();
                FolioSAT = clsFolio.GetFolioOnly(CLS_PagosERP_DAL.BookName);
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL bpBusinessSAT = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                DataTable dtSAT = bpBusinessSAT.GetTableSchema(CLS_PagosERP_DAL.BookName, Variables.Filt_TableSchema);
                iSaved = 0;
                int iLimitSave = 1000;
                foreach (DataRow dr in TablaTemporal.Rows)
                {
                    if (iSaved < iLimitSave)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = Resources.CLS_PagosERP_Casting_Step,
                            MssgGral = Resources.CLS_PagosERP_Casting_Message,
                            MssgDet = string.Format(Variables.CLS_PagosERP_InsertBulkPagos, iCounter, TablaTemporal.Rows.Count)
                        });

                        bool omitir = false;
                        if (System.Convert.ToBoolean(dr["has_error"]))
                        {
                            iInvalidInfo++;
                            if (dr[PagosErpFieldNames.CLS_PagosERP_Errors].ToString().Contains(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.CHKNET_CFDI_VALIDACION_NOCANCELADO) ||
                                dr[PagosErpFieldNames.CLS_PagosERP_Errors].ToString().Contains(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.CHKNET_CFDI_GENERAL_ERROR))
                            {
                                omitir = true;
                            }
                        }
                        if (!omitir)
                        {
                            System.Threading.Thread.Sleep(1);
                            InsertarBookPagoERP(ref dtSAT, dr, iSaved);
                            iSaved++;
                        }
                    }
                    // Same flush rule as in ImportBulkERP, including an empty final batch when the
                    // rows since the last flush were all skipped.
                    if (iSaved == iLimitSave || TablaTemporal.Rows.Count == iCounter + 1)
                    {
                        FolioSAT = iSaved;
                        clsFolio.GetFolio(CLS_PagosERP_DAL.BookName, FolioSAT);
                        FolioSAT = clsFolio.GetFolioOnly(CLS_PagosERP_DAL.BookName);
                        InsertBulk(dtSAT);
                        dtSAT.Clear();
                        iSaved = 0;
                    }
                    iCounter++;
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = Resources.CLS_PagosERP_DisponibleVistaSQLStep
                });
                return iCounter;
            }
            catch (Exception ex)
            {
                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(Variables.CFDI_ERROR_LOG, ex.Message);
                throw new Exception(string.Format(Resources.CLS_PagosERP_ImportBulkERPException, ex.Message));
            }
        }

        /// <summary>
        /// Clean-up before a document-number import. It collects the distinct NoDocumentoPago
        /// values, clears reconciled payments for tipo, and deletes book rows for those documents
        /// in windows of 500. A null or empty table does nothing at all, including the
        /// reconciliation clear.
        /// </summary>
        private void ProcesarPagosERP(LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack broCallBack, DataTable TablaTemporal, string tipo)
        {
            try
            {
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                {
                    broCallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = Resources.CLS_PagosERP_Casting_Step,
                        MssgGral = Resources.CLS_PagosERP_Casting_Message,
                        MssgDet = Resources.CLS_PagosERP_MessageDetail_First
                    });

                    //Extrae todos lo NoDocumentoPago 
                    var GroupNoDocumentoPago = (from dr in TablaTemporal.AsEnumerable() select dr.Field<string>(Variables.CLS_PagosERP_NoDocto)).Distinct();

                    broCallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = Resources.CLS_PagosERP_Casting_Step,
                        MssgGral = Resources.CLS_PagosERP_Casting_Message,
                        MssgDet = Variables.CLS_PagosERP_MessageDetail_Second
                    });

                    CLS_PagosERP_BAL clsBusinessPago = new CLS_PagosERP_BAL();

                    //Ventana de NoDocumentosIN
                    int IteradorLimite = 500;

                    int iterador = 0;
                    CLS_PagoConciliado_DAL clsPConciliado_DAL = new CLS_PagoConciliado_DAL();
                    // The reconciliation clear happens before the emptiness checks and before any
                    // delete, so it runs whenever the table has rows.
                    clsPConciliado_DAL.DeleteALL(tipo);

                    if (GroupNoDocumentoPago == null ) { return; }
                    // GroupNoDocumentoPago is a deferred query, so this ToArray and each one in
                    // the loop rerun Distinct over the table. The table does not change meanwhile,
                    // so every run sees the same rows.
                    if (GroupNoDocumentoPago.ToArray().Length == 0) {return;}

                    try
                    {   while (iterador < GroupNoDocumentoPago.ToArray().Length)
                        {
                            // Window size is 500 values, or whatever remains when fewer are left.
                            // With 1234 documents the windows are 500, 500 and 234; the modulo
                            // leaves the remainder unchanged because it is already below 500.
                            var Limite1 = iterador + IteradorLimite > GroupNoDocumentoPago.ToArray().Length ? (GroupNoDocumentoPago.ToArray().Length - iterador) % IteradorLimite : IteradorLimite;
                            var lista1 = new String[Limite1];
                            Array.Copy(GroupNoDocumentoPago.ToArray(), iterador, lista1, 0, Limite1);


                            // Each value is escaped, then the list is joined and wrapped with
                            // Variables.ComillaSimpleConComa to form the list the delete template
                            // receives. A null document number becomes an empty entry.
                            string strListDocPago = Variables.ComillaSimpleConComa.ToString() + string.Join(Variables.ComillaSimpleConComa.ToString(), lista1.Select(EscapeSqlValue)) + Variables.ComillaSimpleConComa;

                            DeleteByListNoDocto(strListDocPago);
                            iterador = iterador + IteradorLimite;
                        }
                    }
                    catch(Exception ex)
                    {
                        // A failure in any window ends the loop but is only written to the
                        // console. Later windows are then not deleted, and the import carries on.
                        Console.WriteLine(ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ProcesarPagosERP, ex.Message));
            }
        }
        /// <summary>
        /// Clean-up for imports matched row by row. For each incoming row it builds a filter and
        /// looks up one existing book Id. A row with an invoice UUID matches on document number
        /// plus UUID; without one, it adds whichever of FormaPago, MontoPago, SerieFactura and
        /// FolioFactura are present. Positive Ids are gathered as a list such as 12,40,7 and
        /// deleted together after reconciled payments of tipo are cleared.
        /// </summary>
        private void ProcesarPagosERPSql(LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack broCallBack, DataTable TablaTemporal, string tipo)
        {
            try
            {
                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                {
                    broCallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = Resources.CLS_PagosERP_Casting_Step,
                        MssgGral = Resources.CLS_PagosERP_Casting_Message,
                        MssgDet = Resources.CLS_PagosERP_MessageDetail_First
                    });

                    broCallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = Resources.CLS_PagosERP_Casting_Step,
                        MssgGral = Resources.CLS_PagosERP_Casting_Message,
                        MssgDet = Variables.CLS_PagosERP_MessageDetail_Second
                    });

                    CLS_PagosERP_BAL clsBusinessPago = new CLS_PagosERP_BAL();

                    string varIDs = string.Empty;
                    foreach (DataRow dr in TablaTemporal.Rows)
                    {
                        // Every value is escaped before being placed into its resource fragment.
                        // The fragments are appended in a fixed order and together form the filter
                        // that FindNum_docOfPago inserts into its query.
                        var doctoCompuesto = string.Format(Resources.QueryCompuestoObtenerIdPagoglERP, EscapeSqlValue(dr[Variables.ReporteComparativa_NoDocPago].ToString()));

                        if (!string.IsNullOrEmpty(dr["UUIDFactura"].ToString()))
                        {
                            doctoCompuesto = doctoCompuesto + string.Format(Resources.QueryCompuestoObtenerIdPagoglNoVenta, EscapeSqlValue(dr["UUIDFactura"].ToString()));
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(dr["FormaPago"].ToString()))
                            {
                                doctoCompuesto = doctoCompuesto + string.Format(Resources.QueryCompuestoObtenerIdPagoglFormaPago, EscapeSqlValue(dr["FormaPago"].ToString()));
                            }
                            if (!string.IsNullOrEmpty(dr["MontoPago"].ToString()))
                            {
                                doctoCompuesto = doctoCompuesto + string.Format(Resources.QueryCompuestoObtenerIdPagoglMontoPago, EscapeSqlValue(dr["MontoPago"].ToString()));
                            }
                            if (!string.IsNullOrEmpty(dr["SerieFactura"].ToString()))
                            {
                                doctoCompuesto = doctoCompuesto + string.Format(Resources.QueryCompuestoObtenerIdPagoglSerieFactura, EscapeSqlValue(dr["SerieFactura"].ToString()));
                            }
                            if (!string.IsNullOrEmpty(dr["FolioFactura"].ToString()))
                            {
                                doctoCompuesto = doctoCompuesto + string.Format(Resources.QueryCompuestoObtenerIdPagoglFolioFactura, EscapeSqlValue(dr["FolioFactura"].ToString()));
                            }
                        }

                        // One database round trip per incoming row. A result of 0 means no match
                        // and is not collected.
                        int valor = FindNum_docOfPago(doctoCompuesto);

                        if (valor > 0)
                        {
                            if (string.IsNullOrEmpty(varIDs.ToString()))
                            {
                                varIDs = valor.ToString();
                            }
                            else
                            {
                                varIDs = varIDs + "," + valor.ToString();
                            }
                        }
                    }

                    CLS_PagoConciliado_DAL clsPConciliado_DAL = new CLS_PagoConciliado_DAL();
                    // Runs after all lookups are done. The reconciliation clear happens even when
                    // no Ids were found.
                    clsPConciliado_DAL.DeleteALL(tipo);
                    try
                    {   
                        if(!string.IsNullOrEmpty(varIDs))
                        {
                            DeleteByListNoDoctoOfNomDoc(varIDs);
                        }
                    }
                    catch(Exception ex)
                    {
                        // A failed delete is only written to the console, and the import continues
                        // with the old rows left in place.
                        Console.WriteLine(ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ProcesarPagosERP, ex.Message));
            }
        }



        /// <summary>
        /// Inserts DoctoPago into the delete template as it is, so it must already be the escaped,
        /// wrapped list built in ProcesarPagosERP. Returns 0 without querying when the list or the
        /// header table is empty; otherwise returns the scalar converted to int.
        /// </summary>
        public int DeleteByListNoDocto(string DoctoPago)
        {
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable) && !string.IsNullOrEmpty(DoctoPago))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(Resources.Query_DeleteByListDoctoPago, strBookHeaderTable, Variables.CLS_PagosERP_NoDocto, DoctoPago), ConnectionString));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_DeleteByNoDocPagoException, ex.Message));
            }
            return 0;
        }
        
        
        /// <summary>
        /// Turns a comma list of Ids into a quoted list by replacing each comma with ',', so
        /// 12,40,7 becomes 12','40','7. It deletes by the Id column using the same template as
        /// DeleteByListNoDocto. Values are not escaped here.
        /// </summary>
        public int DeleteByListNoDoctoOfNomDoc(string Nom_doc)
        {
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable) && !string.IsNullOrEmpty(Nom_doc))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(Resources.Query_DeleteByListDoctoPago,strBookHeaderTable ,Variables.Id,Nom_doc.Replace(",", "','")), ConnectionString));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_DeleteByNoDocPagoException, ex.Message));
            }
            return 0;
        }

        

        /// <summary>
        /// Filter is a raw SQL fragment placed into the lookup template unchanged, so callers
        /// escape the values inside it. The scalar is converted to int, so a null result gives 0.
        /// An empty filter or an unknown header table returns 0 without querying.
        /// </summary>
        public int FindNum_docOfPago(string Filter)
        {
            try
            {
                if (!string.IsNullOrEmpty(strBookHeaderTable) && !string.IsNullOrEmpty(Filter))
                {
                    return Convert.ToInt32(SqlHelper.ExecuteScalar(string.Format(Resources.query_GetFiltroById,  strBookHeaderTable , Filter), ConnectionString));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_DeleteByNoDocPagoException, ex.Message));
            }
            return 0;
        }


        /// <summary>
        /// Inserta PagoERP en Temporal
        /// </summary>
        /// <param name="dtPagosERP">Tabla de PagosERP a donde se insertara que viene de la tabla temporal</param>
        /// <param name="account">DataRow que contiene los campos de la tabla temporal</param>
        /// <param name="iUltimo">Número de registro actual</param>
        private void InsertarBookPagoERP(ref DataTable dtPagosERP, DataRow account, int iUltimo)
        {
            try
            {
                // Builds one book row from a temporary-table row. Book metadata comes first (book
                // Id, edit time, user initials, available, not captured, active), then the Id,
                // then every payment field copied by column name. Reading a column the temporary
                // table lacks throws, so it needs all of them. Nothing is written to the database
                // until InsertBulk.
                DataRow drNewRow = dtPagosERP.NewRow();
                drNewRow[Variables.IDBOOKPerfil8] = _entity.Id;
                drNewRow[Variables.LastEditedDate] = DateTime.Now.ToString(Variables.yyyyMMddhhmmss);
                // The initials come from the global session user, so the import has to run after
                // that user is set.
                drNewRow[Variables.LastEditedBy] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
                drNewRow[Variables.Deleted] = (int)ModEnums.DeletedField.Available;
                drNewRow[Variables.Captured] = (int)ModEnums.CapturedField.NoCaptured;
                drNewRow[Variables.Activo] = (int)ModEnums.ActivoField.Activo;

                // With FolioSAT at 41, the third kept row of a batch (iUltimo 2) gets Id 43.
                drNewRow[Variables.Id] = FolioSAT + iUltimo;


                if (account[Variables.CLS_PagosERP_Version] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_Version] = account[Variables.CLS_PagosERP_Version].ToString();
                }

                if (account[Variables.CLS_PagosERP_RFCEmisor] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_RFCEmisor] = account[Variables.CLS_PagosERP_RFCEmisor].ToString();
                }

                if (account[Variables.CLS_PagosERP_OrigenComprobante] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_OrigenComprobante] = account[Variables.CLS_PagosERP_OrigenComprobante].ToString();
                }

                if (account[Variables.CLS_PagosERP_TipoComprobante] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_TipoComprobante] = account[Variables.CLS_PagosERP_TipoComprobante].ToString();
                }

                if (account[Variables.CLS_PagosERP_NoDocto] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_NoDocto] = account[Variables.CLS_PagosERP_NoDocto].ToString();
                }

                if (account[Variables.CLS_PagosERP_SeriePago] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_SeriePago] = account[Variables.CLS_PagosERP_SeriePago].ToString();
                }

                if (account[Variables.CLS_PagosERP_FolioPago] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_FolioPago] = account[Variables.CLS_PagosERP_FolioPago].ToString();
                }


                if (account[Variables.CLS_PagosERP_UUIDPago] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_UUIDPago] = account[Variables.CLS_PagosERP_UUIDPago].ToString().ToUpper();
                }

                if (account[Variables.CLS_PagosERP_ClaveProveedor] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_ClaveProveedor] = account[Variables.CLS_PagosERP_ClaveProveedor].ToString();
                }

                if (account[Variables.CLS_PagosERP_RFCProveedor] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_RFCProveedor] = account[Variables.CLS_PagosERP_RFCProveedor].ToString();
                }

                if (account[Variables.CLS_PagosERP_RazonSocialProveedor] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_RazonSocialProveedor] = account[Variables.CLS_PagosERP_RazonSocialProveedor].ToString();
                }

                DateTime dtTemp;
                // An empty cell leaves the column DBNull. Unparseable text gets a fixed fallback
                // date instead of null, which differs from GetEntityObject.
                if (account[Variables.CLS_PagosERP_FechaPago] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_FechaPago].ToString()))
                {
                    if (DateTime.TryParse(account[Variables.CLS_PagosERP_FechaPago].ToString(), out dtTemp))
                    {
                        drNewRow[Variables.CLS_PagosERP_FechaPago] = dtTemp;
                    }
                    else
                    {
                        drNewRow[Variables.CLS_PagosERP_FechaPago] = System.Convert.ToDateTime("01/01/2000");
                    }
                }

                if (account[Variables.CLS_PagosERP_FormaPago] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_FormaPago] = account[Variables.CLS_PagosERP_FormaPago].ToString();
                }

                if (account[Variables.CLS_PagosERP_Moneda] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_Moneda] = account[Variables.CLS_PagosERP_Moneda].ToString();
                }

                // Empty numeric cells are skipped and stay DBNull. Non-empty but unparseable ones
                // are stored as 0 by ConvertFromObjectToDecimal.
                if (account[Variables.CLS_PagosERP_TipoCambio] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_TipoCambio].ToString()))
                {
                    drNewRow[Variables.CLS_PagosERP_TipoCambio] = ConvertFromObjectToDecimal(account[Variables.CLS_PagosERP_TipoCambio].ToString());
                }

                if (account[Variables.CLS_PagosERP_MontoPago] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_MontoPago].ToString()))
                {
                    drNewRow[Variables.CLS_PagosERP_MontoPago] = ConvertFromObjectToDecimal(account[Variables.CLS_PagosERP_MontoPago].ToString());
                }

                if (account[Variables.CLS_PagosERP_FechaRegistro] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_FechaRegistro].ToString()))
                {
                    if (DateTime.TryParse(account[Variables.CLS_PagosERP_FechaRegistro].ToString(), out dtTemp))
                    {
                        drNewRow[Variables.CLS_PagosERP_FechaRegistro] = dtTemp;
                    }
                    else
                    {
                        drNewRow[Variables.CLS_PagosERP_FechaRegistro] = System.Convert.ToDateTime("01/01/2000");
                    }
                }

                if (account[Variables.CLS_PagosERP_SerieFactura] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_SerieFactura] = account[Variables.CLS_PagosERP_SerieFactura].ToString();
                }

                if (account[Variables.CLS_PagosERP_FolioFactura] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_FolioFactura] = account[Variables.CLS_PagosERP_FolioFactura].ToString();
                }

                if (account[Variables.CLS_PagosERP_UUIDFactura] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_UUIDFactura] = account[Variables.CLS_PagosERP_UUIDFactura].ToString().ToUpper();
                }

                // There is no empty check here. An empty FechaFacturacion fails TryParse and is
                // stored as the fallback date, whereas empty FechaPago and FechaRegistro stay
                // DBNull.
                if (account[Variables.CLS_PagosERP_FechaFacturacion] != null)
                {
                    if (DateTime.TryParse(account[Variables.CLS_PagosERP_FechaFacturacion].ToString(), out dtTemp))
                    {
                        drNewRow[Variables.CLS_PagosERP_FechaFacturacion] = dtTemp;
                    }
                    else
                    {
                        drNewRow[Variables.CLS_PagosERP_FechaFacturacion] = System.Convert.ToDateTime("01/01/2000");
                    }
                }

                if (account[Variables.CLS_PagosERP_MonedaDR] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_MonedaDR] = account[Variables.CLS_PagosERP_MonedaDR].ToString();
                }

                if (account[Variables.CLS_PagosERP_TipoCambioDR] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_TipoCambioDR].ToString()))
                {
                    drNewRow[Variables.CLS_PagosERP_TipoCambioDR] = ConvertFromObjectToDecimal(account[Variables.CLS_PagosERP_TipoCambioDR].ToString());
                }

                if (account[Variables.CLS_PagosERP_Parcialidad] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_Parcialidad] = account[Variables.CLS_PagosERP_Parcialidad].ToString();
                }

                if (account[Variables.CLS_PagosERP_ImporteFactura] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_ImporteFactura].ToString()))
                {
                    drNewRow[Variables.CLS_PagosERP_ImporteFactura] = ConvertFromObjectToDecimal(account[Variables.CLS_PagosERP_ImporteFactura].ToString());
                }

                if (account[Variables.CLS_PagosERP_ImportePagado] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_ImportePagado].ToString()))
                {
                    drNewRow[Variables.CLS_PagosERP_ImportePagado] = ConvertFromObjectToDecimal(account[Variables.CLS_PagosERP_ImportePagado].ToString());
                }

                if (account[Variables.CLS_PagosERP_SaldoFactura] != null && !string.IsNullOrEmpty(account[Variables.CLS_PagosERP_SaldoFactura].ToString()))
                {
                    drNewRow[Variables.CLS_PagosERP_SaldoFactura] = ConvertFromObjectToDecimal(account[Variables.CLS_PagosERP_SaldoFactura].ToString());
                }

                if (account[Variables.CLS_PagosERP_Departamento] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_Departamento] = account[Variables.CLS_PagosERP_Departamento].ToString();
                }

                if (account[Variables.CLS_PagosERP_ReferenciaERP] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_ReferenciaERP] = account[Variables.CLS_PagosERP_ReferenciaERP].ToString();
                }

                // The error flag is parsed from its text, so only True or False in any case is
                // accepted. A DBNull cell reads as empty text and throws, and the catch below
                // rewraps it.
                if (account[Variables.CLS_PagosERP_Error] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_Error] = System.Convert.ToBoolean(account[Variables.CLS_PagosERP_Error].ToString());
                }
                else
                {
                    drNewRow[Variables.CLS_PagosERP_Error] = false;
                }

                if (account[Variables.CLS_PagosERP_MetodoPago] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_MetodoPago] = account[Variables.CLS_PagosERP_MetodoPago].ToString();
                }
                if (account[Variables.CLS_PagosERP_Comentarios] != null)
                {
                    drNewRow[Variables.CLS_PagosERP_Comentarios] = account[Variables.CLS_PagosERP_Comentarios].ToString();
                }

                // The row joins dtPagosERP only after every field has converted. A throw above
                // leaves the batch without it and aborts the import.
                dtPagosERP.Rows.Add(drNewRow);
            }

            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_Error, ex.Message));
            }
        }

        /// <summary>
        /// Método encargado de insertar masivamente los registros en una tabla de la conexión externa.
        /// </summary>
        /// <param name="nameTable">Nombre de la tabla destino</param>
        /// <param name="dt">DataTable con los registros a insertar</param>
        /// <param name="ConnectionStringExterna">Cadena de conexión externa</param>
        public void insertBulkExterna(string nameTable, DataTable dt, string ConnectionStringExterna)
        {
            try
            {
                // Copies all rows in one batch: BatchSize equals the row count, and an empty table
                // gives 0, which SqlBulkCopy also treats as a single batch. BulkCopyTimeout is in
                // seconds. With no column mappings, columns are matched by position, so dt's
                // column order must follow the destination table.
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(ConnectionStringExterna))
                {
                    bulkCopy.DestinationTableName = nameTable;
                    bulkCopy.BatchSize = dt.Rows.Count; // set size
                    bulkCopy.BulkCopyTimeout = 9999; // set timeout
                    bulkCopy.WriteToServer(dt);
                    bulkCopy.Close();

                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Variables.InsertBulk_CException, ex.Message));
            }
        }

        /// <summary>
        /// Método encargado de insertar masivamente los registros en el Book PagosERP.
        /// </summary>
        /// <param name="dt">DataTable con los registros a insertar</param>
        private void InsertBulk(DataTable dt)
        {
            try
            {
                // Writes to the header table resolved in the constructor, but on the global system
                // connection string as it stands now, not on ConnectionString, so a connection
                // change made since construction redirects the write. Batch and column rules are
                // as in insertBulkExterna, and dtSAT's columns come from the book's table schema.
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
                {
                    bulkCopy.DestinationTableName = strBookHeaderTable;
                    bulkCopy.BatchSize = dt.Rows.Count; // set size
                    bulkCopy.BulkCopyTimeout = 9999; // set timeout
                    bulkCopy.WriteToServer(dt);
                    bulkCopy.Close();
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_Load_Error, ex.Message));
            }
        }

        /// <summary>
        /// Método de conciliación de pagos: concilia todos los pagos (CLS_PagoConciliado_DAL).
        /// </summary>
        public void ConciliarPagos()
        {
            try
            {
                // Creates a new reconciliation object that reports through this instance's
                // CallBack; a null CallBack is passed on unchanged.
                new CLS_PagoConciliado_DAL { CallBack = CallBack }.ConciliarPagos(string.Empty, string.Empty, string.Empty, string.Empty);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_ProblemasConciliarPagos, ex.Message));
            }
        }

        /// <summary>
        /// Metodo usado para saber si existen registros del tipo indicado.
        /// </summary>
        /// <param name="tipo">Tipo de registro a buscar</param>
        /// <returns>true si existen registros</returns>        
        public bool ExistsRegister(string tipo)
        {
            // There is no try/catch, so database errors reach the caller unwrapped. tipo is
            // escaped before formatting. The scalar becomes true for any nonzero count and false
            // for 0 or a null result.
            return Convert.ToBoolean(LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(string.Format(Resources.Query_CLS_ExisteRegistro, strBookHeaderTable, EscapeSqlValue(tipo)), ConnectionString));
        }

        /// <summary>
        /// Método encargado de regresar la lista de pagoserp de la conexión externa.
        /// </summary>
        /// <param name="tableName">Nombre de la tabla a obtener de la conexión externa</param>        
        /// <param name="ConnectionStringExternal">Cadena de conexión externa</param>
        /// <returns>Lista de PagoERP de la conexión externa</returns>        
        public DataTable getPagosERPPorTablaExterna(string tableName, string ConnectionStringExternal)
        {
            try
            {
                // The name is first checked through the parameterised OBJECT_ID lookup, and only
                // then formatted into the script after the prefix fragment. A missing table ends
                // as ArgumentException text inside the Querying_extrenal message.
                VerificarTablaExterna(tableName, ConnectionStringExternal);
                string Script = Resources.Script_getPagosERPPrefix + string.Format(Resources.Script_getPagosERPAll, tableName);
                return SqlHelper.ExecuteDatatable(Script, ConnectionStringExternal);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_Querying_extrenal, ex.Message));
            }
        }

        /// <summary>
        /// Método encargado de regresar la lista de pagoserp de la conexión externa.
        /// </summary>
        /// <param name="tableName">Nombre de la tabla a obtener de la conexión externa</param>
        /// <param name="RFC">RFC de la la compañia</param>
        /// <param name="ConnectionStringExternal">Cadena de conexión externa</param>
        /// <returns>Lista de PagoERP de la conexión externa</returns>        
        public DataTable getPagosERPSATYNoEnTablaExterna(string tableName, string RFC, string ConnectionStringExternal)
        {
            try
            {
                // The same existence check runs first. The RFC is escaped, and the query runs on
                // the external connection, not on this instance's.
                VerificarTablaExterna(tableName, ConnectionStringExternal);
                return SqlHelper.ExecuteDatatable(string.Format(Resources.Query_ObtenerDatosParaEnviar, tableName, EscapeSqlValue(RFC)), ConnectionStringExternal);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_Pagos_Erp_No_Enviado, ex.Message));
            }
        }

        /// <summary>
        /// Método encargado de regresar la lista de pagos que solo existen en Audita.NET
        /// </summary>
        /// <returns>Lista de PagoERP de Audita.NET</returns>        
        public DataTable getPagosERPSoloAuditaNET()
        {
            try
            {
                // The query is assembled line by line from resource fragments in a fixed order:
                // the select head, then a SAT/ERP pair of fragments for each compared field, then
                // the source and condition fragments. Each fragment is one piece of a single
                // statement joined by line breaks, so reordering them changes the statement.
                StringBuilder sb = new StringBuilder(Resources.CLS_PagosERP_select_first);
                sb.AppendLine();
                sb.AppendLine(Resources.CLS_PagosERP_select_second);
                sb.AppendLine(Resources.CLS_PagosERP_select_third);
                sb.AppendLine(Resources.CLS_PagosERP_select_fourth);
                sb.AppendLine(Resources.CLS_PagosERP_pago_nodocpago);


                sb.AppendLine(Resources.CLS_PagosERP_pago_SerieFacturacion);
                sb.AppendLine(Resources.CLS_PagosERP_pago_FolioFacturacion);
                sb.AppendLine(Resources.CLS_PagosERP_pago_UUID_facturacion);
                sb.AppendLine(Resources.CLS_PagosERP_pago_monedaDR);
                sb.AppendLine(Resources.CLS_PagosERP_pago_monedaDRERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_tipocambioDR);
                sb.AppendLine(Resources.CLS_PagosERP_pago_tipocambioDRERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_parcialidad);
                sb.AppendLine(Resources.CLS_PagosERP_pago_parcialidaderp);
                sb.AppendLine(Resources.CLS_PagosERP_pago_departamento);
                sb.AppendLine(Resources.CLS_PagosERP_pago_departamentoERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_referenciaERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_referenciaERPERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_fecharegistro);
                sb.AppendLine(Resources.CLS_PagosERP_pago_fecharegistroERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_fechafacturacion);
                sb.AppendLine(Resources.CLS_PagosERP_pago_fechafacturacionERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_importe_facturacion);
                sb.AppendLine(Resources.CLS_PagosERP_pago_importe_facturacionERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_importe_pagado);
                sb.AppendLine(Resources.CLS_PagosERP_pago_importe_pagadoERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_SaldoFactura);
                sb.AppendLine(Resources.CLS_PagosERP_pago_SaldoFacturaERP);


                sb.AppendLine(Resources.CLS_PagosERP_pago_formaPago);
                sb.AppendLine(Resources.CLS_PagosERP_pago_formaPagoERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_serieF);
                sb.AppendLine(Resources.CLS_PagosERP_pago_seriePagoERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_folioFactura);
                sb.AppendLine(Resources.CLS_PagosERP_pago_folioPagoERP);
                sb.AppendLine(Resources.CLS_PagosERP_pago_metodoPago);
                sb.AppendLine(Resources.CLS_PagosERP_pago_metodoPagoERP);


                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_cond);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_very_contains);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_very_errors);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_and);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_very_contains_err);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_very_errors_rows);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_or);
                sb.AppendLine(Resources.CLS_PagosERP_Query_PagosERP_getAll_orIsNull);


                // Runs on this instance's ConnectionString, and errors reuse the external-query
                // resource message.
                return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(Resources.CLS_PagosERP_Querying_extrenal, ex.Message));
            }
        }

        /// <summary>
        /// Switches the whole process to a project's databases. The project is read from the local
        /// system store by Id, and fetched from the license web service when it is not there. Its
        /// values are then written into GLOBAL.CONFIG, the system, password and Estuder connection
        /// strings are rebuilt, and finally the system connection is tested. ProjectId is parsed
        /// with Convert.ToInt32, so non-numeric text throws unwrapped.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo projectinfo = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(Convert.ToInt32(ProjectId));
            if ((projectinfo == null))
            {
                using (var Service = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service())
                {
                    Service.AuthSoapHdValue = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd();
                    // The service header's user name and password are both produced from the same
                    // stored constant: decrypted with AES256_Decrypt, then encrypted again with
                    // Encrypt.
                    Service.AuthSoapHdValue.UserName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.New_CVPL));
                    Service.AuthSoapHdValue.Password = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.AES256_Decrypt(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.New_CVPL));

                    LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo fromWS = Service.GetProject(Convert.ToInt32(ProjectId));
                    if ((fromWS == null))
                    {
                        throw new Exception(string.Format(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.Msg_Err_ProjNotFoundRemote, ProjectId));
                    }
                    projectinfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                    // A remote project gets IdSerial 0 and an empty LicenseSerial, so LicenseCode
                    // below becomes 0.
                    projectinfo.EstuderDatabase = fromWS.EstuderDatabsase;
                    projectinfo.PasswordDatabase = fromWS.PasswordDatabase;
                    projectinfo.EbookDatabase = fromWS.EbookDatabase;
                    projectinfo.PasswordPassword = fromWS.PasswordPassword;
                    projectinfo.ConfigurationName = fromWS.ConfigurationName;
                    projectinfo.PasswordServer = fromWS.PasswordServer;
                    projectinfo.PasswordUser = fromWS.PasswordUser;
                    projectinfo.IdSerial = 0;
                    projectinfo.Id = fromWS.Id;
                    projectinfo.LicenseObjectId = fromWS.LicenseObjectId;
                    projectinfo.LicenseSerial = string.Empty;
                }
            }            

            // The global settings are overwritten before the connection test at the end, so a
            // failed test leaves the new values in place for every instance.
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbEstuder = projectinfo.EstuderDatabase;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbPass = projectinfo.PasswordDatabase;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem = projectinfo.EbookDatabase;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.Password = projectinfo.PasswordPassword;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectName = projectinfo.ConfigurationName;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server = projectinfo.PasswordServer;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username = projectinfo.PasswordUser;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode = projectinfo.IdSerial.ToString();
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectCode = projectinfo.Id.ToString();
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseObjectId = projectinfo.LicenseObjectId;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial = projectinfo.LicenseSerial;
            // There are two templates. With a user name, Str_Connection_WR_UsPass takes server,
            // user, password and database; without one, Str_Connection_WR takes database, then
            // server. The three strings differ only in the database: DbSystem, DbPass or
            // DbEstuder.
            if (!string.IsNullOrEmpty(LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username))
            {
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = String.Format(Resources.Str_Connection_WR_UsPass, LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem.ToString().Trim());
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString = String.Format(Resources.Str_Connection_WR_UsPass, LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbPass.ToString().Trim());

                LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString = String.Format(Resources.Str_Connection_WR_UsPass, LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Username.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Password.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbEstuder.ToString().Trim());
            }
            else
            {
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = String.Format(Resources.Str_Connection_WR, LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbSystem.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server.ToString().Trim());
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString = String.Format(Resources.Str_Connection_WR, LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbPass.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server.ToString().Trim());
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString = String.Format(Resources.Str_Connection_WR, LORVAVEX.PROCNASA.GLOBAL.CONFIG.DbEstuder.ToString().Trim(), LORVAVEX.PROCNASA.GLOBAL.CONFIG.Server.ToString().Trim());
            }


            // The aliases are mapped as follows: CONN_STRING_SIST receives the Estuder string,
            // CONN_STRING_PASS the password-database string, and CONN_STRING_BOOK the system
            // string.
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.ProgramName;
            // Only the system connection is tested. An instance created before this call keeps the
            // ConnectionString it captured at construction.
            if (!SqlHelper.VerifyDatabaseConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                throw new Exception(string.Format(CoreFoundation.ChkNet.BusinessLayer.Cryptography.Variables.Msg_Err_DB_NotConnected, ProjectId));
            }
        }

        #endregion
    }
}

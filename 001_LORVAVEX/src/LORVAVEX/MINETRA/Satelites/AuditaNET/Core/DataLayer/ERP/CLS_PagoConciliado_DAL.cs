/*
 * Stores reconciled payments in a two-table book, a header table per payment and a detail table
 * for its invoices, and runs the reconciliation that fills it. Insert and Update turn an entity
 * into column/value lists for shared book helpers. The conciliation path runs a stored procedure
 * that returns one flat row per payment and invoice, classifies each row in VerificarPagosSAT,
 * splits and groups the rows in SepararPagosFacturas, and bulk-copies them in batches in
 * GuardarPagos. CallBack must be set before any conciliation method, because they fire progress
 * events on it without a check. Other methods delete, query or update the tables with SQL built
 * from StringLookup fragments.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CFD;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.PROCNASA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.PROCNASA.BackgroundTask;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
	/// <summary>
	/// The header and detail table names are resolved once, in the constructor. Assigning
	/// ConnectionString later changes the database that queries run against, but not which tables
	/// they name.
	/// </summary>
	public class CLS_PagoConciliado_DAL
	{
		#region Constants

        /// <summary>
        /// The same key goes to MaestraDAL for the table names, to the book insert and update
        /// helpers, and to the folio and schema calls in GuardarPagos. Every path therefore
        /// addresses one book.
        /// </summary>
        public const string BookName = "PagosConciliados";

		#endregion

		#region Attributes

        /// <summary>
        /// Stays null when the constructor finds no connection string. Methods that call it, such
        /// as the CFD-table lookups, then fail inside their try blocks and surface as wrapped
        /// exceptions.
        /// </summary>
        public CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Null until the constructor resolves it. The delete and status methods test for an empty
        /// value before they build SQL, and skip or throw instead.
        /// </summary>
        private string headerTableName;
        private string detailTableName;
        /// <summary>
        /// The constructor creates an empty instance, and GetRangosPlantillas replaces it with the
        /// stored configuration at the start of every VerificarPagosSAT run. DiferenciaCantidades
        /// is the amount tolerance and FechaEntradaVigor is the cutoff date read there.
        /// </summary>
        private CLS_ConfigERPInfo configERPInfo;
        /// <summary>
        /// Receives every progress event. No conciliation method checks it for null, so an unset
        /// callback makes the first FireEvent throw a NullReferenceException, which is then wrapped
        /// in the method's error message.
        /// </summary>
        private CLS_BackgroundCallBack callBack;
        /// <summary>
        /// Used by the instance queries, the deletes and the bulk copy. Conciliar, ConciliarPagos
        /// and ConciliarParcialidades run their procedures against CONFIG.SystemConnectionString
        /// instead.
        /// </summary>
        private string connectionString;
        private DataTable tablaAuxiliar = new DataTable();
        private string valorAuxiliar1 = string.Empty;
        private string valorAuxiliar2 = string.Empty;
        #endregion

		#region Constructor

        /// <summary>
        /// The connection string is settled first and the table names second, because name
        /// resolution only happens when some connection string is available.
        /// </summary>
        public CLS_PagoConciliado_DAL()
        {
            // On a new instance the backing field is still null. This therefore copies the system
            // connection string whenever one is configured.
            if (string.IsNullOrEmpty(ConnectionString) && !string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
            }

            // Without any connection string, MaestraDAL, the table names and configERPInfo all
            // stay null. Later methods then see empty table names or fail on MaestraDAL.
            if (!string.IsNullOrEmpty(ConnectionString))
            {
                MaestraDAL = new CLS_MAESTRA();

                // Both names come from the same book key. The detail and header deletes join the
                // two tables, so they need both names.
                headerTableName = MaestraDAL.GetHeaderTableName(BookName);
                detailTableName = MaestraDAL.GetDetailTableName(BookName);
                configERPInfo = new CLS_ConfigERPInfo();
            }
        }

		#endregion

		#region Public properties

        /// <summary>
        /// Assign this before calling any conciliation method. Those methods and GuardarPagos call
        /// FireEvent many times per run, including once per payment and once per invoice while
        /// saving.
        /// </summary>
        public CLS_BackgroundCallBack CallBack
        {
        	get { return callBack; }
            set { callBack = value; }
        }

        /// <summary>
        /// Plain storage with no validation. Setting it after construction does not re-resolve the
        /// table names.
        /// </summary>
        public string ConnectionString
        {
            get { return connectionString; }
            set { connectionString = value; }
        }
		#endregion

		#region Public methods

        /// <summary>
        /// Insertar una registro en la tabla de destino que contiene la entidad CLS_PagoConciliado_Info, retorna el ID del registro creado
        /// </summary>
        /// <param name="PagoConciliadoInfo"></param>
        /// <returns></returns>
        public int Insert(CLS_PagoConciliado_Info PagoConciliadoInfo)
        {
            // Any failure, including one raised by the book helper, is rethrown as a plain
            // Exception. Its message is the resource text formatted with the original message, and
            // the original exception is not attached.
            try
            {
                // A null entity returns 0 without touching the database. Callers cannot tell this
                // apart from a helper that returned 0.
                if (PagoConciliadoInfo != null)
                {
                    // Stays null when the payment has no invoices, and that null is what reaches
                    // InsertinBook.
                    List<List<CLS_FieldValues>> details = null;

                    // Each entry pairs a column name with the value as text. Where a FieldType is
                    // given it marks how the text is typed; the remaining entries use the
                    // two-argument constructor. Column names must match the header table.
                    List<CLS_FieldValues> headerValues = new List<CLS_FieldValues>();

                    // The entity property is spelled NoDocumentopago, with a lowercase p, but it
                    // fills the NoDocumentoPago column that the deletes and lookups filter on.
                    headerValues.Add(new CLS_FieldValues("NoDocumentoPago", PagoConciliadoInfo.NoDocumentopago));
                    headerValues.Add(new CLS_FieldValues("RFCEmpresa", PagoConciliadoInfo.RFCEmpresa));
                    headerValues.Add(new CLS_FieldValues("Clave", PagoConciliadoInfo.Clave));
                    headerValues.Add(new CLS_FieldValues("RFC", PagoConciliadoInfo.RFC));
                    headerValues.Add(new CLS_FieldValues("RazonSocial", PagoConciliadoInfo.RazonSocial));
                    headerValues.Add(new CLS_FieldValues("FechaPago", PagoConciliadoInfo.FechaPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    headerValues.Add(new CLS_FieldValues("FormaPago", PagoConciliadoInfo.FormaPago));
                    headerValues.Add(new CLS_FieldValues("Moneda", PagoConciliadoInfo.Moneda));
                    headerValues.Add(new CLS_FieldValues("TipoComprobante", PagoConciliadoInfo.TipoComprobante));
                    headerValues.Add(new CLS_FieldValues("TipoCambio", PagoConciliadoInfo.TipoCambio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                    headerValues.Add(new CLS_FieldValues("MontoPago", PagoConciliadoInfo.MontoPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                    headerValues.Add(new CLS_FieldValues("SeriePago", PagoConciliadoInfo.SeriePago));
                    headerValues.Add(new CLS_FieldValues("FolioPago", PagoConciliadoInfo.FolioPago));
                    headerValues.Add(new CLS_FieldValues("UUIDPago", PagoConciliadoInfo.UUIDPago));
                    headerValues.Add(new CLS_FieldValues("RFCReceptorSAT", PagoConciliadoInfo.RFCReceptorSAT));
                    headerValues.Add(new CLS_FieldValues("RFCEmisorSAT", PagoConciliadoInfo.RFCEmisorSAT));
                    headerValues.Add(new CLS_FieldValues("NombreEmisorSAT", PagoConciliadoInfo.NombreEmisorSAT));
                    headerValues.Add(new CLS_FieldValues("UUIDPagoSAT", PagoConciliadoInfo.UUIDPagoSAT));
                    // These tax-authority dates are tagged String, unlike FechaPago, which is
                    // tagged DateTime. They travel as whatever text ToString produces. The
                    // conciliation path instead formats them with FormatearFechaSAT before they
                    // are saved.
                    headerValues.Add(new CLS_FieldValues("FechaPagoSAT", PagoConciliadoInfo.FechaPagoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("FechaFacturacionSAT", PagoConciliadoInfo.FechaFacturacionSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("FechaTimbradoSAT", PagoConciliadoInfo.FechaTimbradoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("MonedaSAT", PagoConciliadoInfo.MonedaSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("MontoPagoSAT", PagoConciliadoInfo.MontoPagoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                    // Boolean properties become their ToString text before being tagged Bool, so
                    // the helper receives text rather than bit values.
                    headerValues.Add(new CLS_FieldValues("ExisteSAT", PagoConciliadoInfo.ExisteSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("DatosCorrectos", PagoConciliadoInfo.DatosCorrectos.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("ExisteEmpresa", PagoConciliadoInfo.ExisteEmpresa.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("Notificar", PagoConciliadoInfo.Notificar.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("CorreoProveedor", PagoConciliadoInfo.CorreoProveedor));
                    headerValues.Add(new CLS_FieldValues("Plantillas", PagoConciliadoInfo.Plantillas));
                    headerValues.Add(new CLS_FieldValues("Mensajes", PagoConciliadoInfo.Mensajes));


                    // A null or empty invoice list leaves details null, so only a header is
                    // written.
                    if (PagoConciliadoInfo.Facturas != null && PagoConciliadoInfo.Facturas.Count > 0)
                    {
                        details = new List<List<CLS_FieldValues>>();

                        // Each invoice becomes one detail row, in list order.
                        foreach (CLS_PagoConciliado_Info.CLS_FacturaConcliada_Info f in PagoConciliadoInfo.Facturas)
                        {
                            List<CLS_FieldValues> detailValues = new List<CLS_FieldValues>();

                            // The detail's IdCabecero comes from the invoice's own IdPagoERP
                            // property, not from the header id being created, so callers must set
                            // it on each invoice.
                            detailValues.Add(new CLS_FieldValues("IdCabecero", f.IdPagoERP.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                            detailValues.Add(new CLS_FieldValues("SerieFactura", f.SerieFactura));
                            detailValues.Add(new CLS_FieldValues("FolioFactura", f.FolioFactura));
                            detailValues.Add(new CLS_FieldValues("UUIDFactura", f.UUIDFactura));
                            detailValues.Add(new CLS_FieldValues("MonedaDR", f.MonedaDR));
                            detailValues.Add(new CLS_FieldValues("TipoCambioDR", f.TipoCambioDR.ToString()));
                            detailValues.Add(new CLS_FieldValues("MetodoPago", f.MetodoPago));
                            detailValues.Add(new CLS_FieldValues("Parcialidad", f.Parcialidad));
                            detailValues.Add(new CLS_FieldValues("Departamento", f.Departamento));
                            detailValues.Add(new CLS_FieldValues("ReferenciaERP", f.ReferenciaERP));
                            detailValues.Add(new CLS_FieldValues("FechaRegistro", f.FechaRegistro.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                            detailValues.Add(new CLS_FieldValues("FechaFacturacion", f.FechaFacturacion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                            detailValues.Add(new CLS_FieldValues("ImporteFactura", f.ImporteFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("ImportePagado", f.ImportePagado.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("SaldoFactura", f.SaldoFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("Comentarios", f.Comentarios));
                            detailValues.Add(new CLS_FieldValues("UUIDFacturaSAT", f.UUIDFacturaSAT));
                            detailValues.Add(new CLS_FieldValues("MetodoPagoSAT", f.MetodoPagoSAT));
                            detailValues.Add(new CLS_FieldValues("MonedaDRSAT", f.MonedaDRSAT));
                            detailValues.Add(new CLS_FieldValues("ImportePagadoSAT", f.ImportePagadoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("ImporteFacturaSAT", f.ImporteFacturaSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("DiferenciaFactura", f.DiferenciaFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("DiferenciaPago", f.DiferenciaPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("ExisteSAT", f.ExisteSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                            detailValues.Add(new CLS_FieldValues("DatosCorrectos", f.DatosCorrectos.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                            detailValues.Add(new CLS_FieldValues("ExisteEmpresa", f.ExisteEmpresa.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                            detailValues.Add(new CLS_FieldValues("Mensajes", f.Mensajes));
                            detailValues.Add(new CLS_FieldValues("Errores", f.Errores));

                            details.Add(detailValues);
                        }
                    }

                    // Returns whatever InsertinBook returns, which the summary describes as the id
                    // of the new record.
                    return Functions.InsertinBook(BookName, headerValues, details, ConnectionString);
                }

                // Reached only for a null entity.
                return 0;
            }
            catch (Exception ex)
            {
                // The message comes from the Insert resource entry, formatted with the inner
                // message.
                throw new Exception(String.Format(Resources.Err_DAL_CLS_PagoConciliado_DAL_Insert, ex.Message));
            }
        }

        /// <summary>
        /// Actualiza un pago conciliado en la tabla de destino, la entidad CLS_PagoConciliado_Info y el Id del registro que se desea actualizar es obligatorio, por ende se tiene que buscar el registro a actualizar primero
        /// </summary>
        /// <param name="PagoConciliadoInfo"></param>
        /// <returns></returns>
        public int Update(CLS_PagoConciliado_Info PagoConciliadoInfo)
        {
            // The mapping below mirrors Insert field by field. A column added to one method has to
            // be added to the other, or updates and inserts will write different sets of columns.
            try
            {
                // A null entity returns 0 without a database call.
                if (PagoConciliadoInfo != null)
                {
                    // Null when there are no invoices, and passed to UpdateinBook as null.
                    List<List<CLS_FieldValues>> details = null;

                    List<CLS_FieldValues> headerValues = new List<CLS_FieldValues>();

                    headerValues.Add(new CLS_FieldValues("NoDocumentoPago", PagoConciliadoInfo.NoDocumentopago));
                    headerValues.Add(new CLS_FieldValues("RFCEmpresa", PagoConciliadoInfo.RFCEmpresa));
                    headerValues.Add(new CLS_FieldValues("Clave", PagoConciliadoInfo.Clave));
                    headerValues.Add(new CLS_FieldValues("RFC", PagoConciliadoInfo.RFC));
                    headerValues.Add(new CLS_FieldValues("RazonSocial", PagoConciliadoInfo.RazonSocial));
                    headerValues.Add(new CLS_FieldValues("FechaPago", PagoConciliadoInfo.FechaPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                    headerValues.Add(new CLS_FieldValues("FormaPago", PagoConciliadoInfo.FormaPago));
                    headerValues.Add(new CLS_FieldValues("Moneda", PagoConciliadoInfo.Moneda));
                    headerValues.Add(new CLS_FieldValues("TipoComprobante", PagoConciliadoInfo.TipoComprobante));
                    headerValues.Add(new CLS_FieldValues("TipoCambio", PagoConciliadoInfo.TipoCambio.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                    headerValues.Add(new CLS_FieldValues("MontoPago", PagoConciliadoInfo.MontoPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                    headerValues.Add(new CLS_FieldValues("SeriePago", PagoConciliadoInfo.SeriePago));
                    headerValues.Add(new CLS_FieldValues("FolioPago", PagoConciliadoInfo.FolioPago));
                    headerValues.Add(new CLS_FieldValues("UUIDPago", PagoConciliadoInfo.UUIDPago));
                    headerValues.Add(new CLS_FieldValues("RFCReceptorSAT", PagoConciliadoInfo.RFCReceptorSAT));
                    headerValues.Add(new CLS_FieldValues("RFCEmisorSAT", PagoConciliadoInfo.RFCEmisorSAT));
                    headerValues.Add(new CLS_FieldValues("NombreEmisorSAT", PagoConciliadoInfo.NombreEmisorSAT));
                    headerValues.Add(new CLS_FieldValues("UUIDPagoSAT", PagoConciliadoInfo.UUIDPagoSAT));
                    headerValues.Add(new CLS_FieldValues("FechaPagoSAT", PagoConciliadoInfo.FechaPagoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("FechaFacturacionSAT", PagoConciliadoInfo.FechaFacturacionSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("FechaTimbradoSAT", PagoConciliadoInfo.FechaTimbradoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("MonedaSAT", PagoConciliadoInfo.MonedaSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.String));
                    headerValues.Add(new CLS_FieldValues("MontoPagoSAT", PagoConciliadoInfo.MontoPagoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                    headerValues.Add(new CLS_FieldValues("ExisteSAT", PagoConciliadoInfo.ExisteSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("DatosCorrectos", PagoConciliadoInfo.DatosCorrectos.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("ExisteEmpresa", PagoConciliadoInfo.ExisteEmpresa.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("Notificar", PagoConciliadoInfo.Notificar.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                    headerValues.Add(new CLS_FieldValues("CorreoProveedor", PagoConciliadoInfo.CorreoProveedor));
                    headerValues.Add(new CLS_FieldValues("Plantillas", PagoConciliadoInfo.Plantillas));
                    headerValues.Add(new CLS_FieldValues("Mensajes", PagoConciliadoInfo.Mensajes));


                    // The detail rows are rebuilt from the current invoice list. What UpdateinBook
                    // does with existing detail rows is decided inside that helper.
                    if (PagoConciliadoInfo.Facturas != null && PagoConciliadoInfo.Facturas.Count > 0)
                    {
                        details = new List<List<CLS_FieldValues>>();

                        foreach (CLS_PagoConciliado_Info.CLS_FacturaConcliada_Info f in PagoConciliadoInfo.Facturas)
                        {
                            List<CLS_FieldValues> detailValues = new List<CLS_FieldValues>();

                            detailValues.Add(new CLS_FieldValues("IdCabecero", f.IdPagoERP.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Integer));
                            detailValues.Add(new CLS_FieldValues("SerieFactura", f.SerieFactura));
                            detailValues.Add(new CLS_FieldValues("FolioFactura", f.FolioFactura));
                            detailValues.Add(new CLS_FieldValues("UUIDFactura", f.UUIDFactura));
                            detailValues.Add(new CLS_FieldValues("MonedaDR", f.MonedaDR));
                            detailValues.Add(new CLS_FieldValues("TipoCambioDR", f.TipoCambioDR.ToString()));
                            detailValues.Add(new CLS_FieldValues("MetodoPago", f.MetodoPago));
                            detailValues.Add(new CLS_FieldValues("Parcialidad", f.Parcialidad));
                            detailValues.Add(new CLS_FieldValues("Departamento", f.Departamento));
                            detailValues.Add(new CLS_FieldValues("ReferenciaERP", f.ReferenciaERP));
                            detailValues.Add(new CLS_FieldValues("FechaRegistro", f.FechaRegistro.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                            detailValues.Add(new CLS_FieldValues("FechaFacturacion", f.FechaFacturacion.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.DateTime));
                            detailValues.Add(new CLS_FieldValues("ImporteFactura", f.ImporteFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("ImportePagado", f.ImportePagado.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("SaldoFactura", f.SaldoFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("Comentarios", f.Comentarios));
                            detailValues.Add(new CLS_FieldValues("UUIDFacturaSAT", f.UUIDFacturaSAT));
                            detailValues.Add(new CLS_FieldValues("MetodoPagoSAT", f.MetodoPagoSAT));
                            detailValues.Add(new CLS_FieldValues("MonedaDRSAT", f.MonedaDRSAT));
                            detailValues.Add(new CLS_FieldValues("ImportePagadoSAT", f.ImportePagadoSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("ImporteFacturaSAT", f.ImporteFacturaSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("DiferenciaFactura", f.DiferenciaFactura.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("DiferenciaPago", f.DiferenciaPago.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Decimal));
                            detailValues.Add(new CLS_FieldValues("ExisteSAT", f.ExisteSAT.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                            detailValues.Add(new CLS_FieldValues("DatosCorrectos", f.DatosCorrectos.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                            detailValues.Add(new CLS_FieldValues("ExisteEmpresa", f.ExisteEmpresa.ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Bool));
                            detailValues.Add(new CLS_FieldValues("Mensajes", f.Mensajes));
                            detailValues.Add(new CLS_FieldValues("Errores", f.Errores));

                            details.Add(detailValues);
                        }
                    }

                    // The target record is chosen by PagoConciliadoInfo.Id, so the entity must
                    // first be loaded or have its Id set. The helper's return value passes
                    // straight through.
                    return Functions.UpdateinBook(BookName, headerValues, details, PagoConciliadoInfo.Id, ConnectionString);
                }

                // Reached only for a null entity.
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(Resources.Err_DAL_CLS_PagoConciliado_DAL_Insert, ex.Message));
            }
        }

        /// <summary>
        /// Doubles every single quote so that a value can sit inside a quoted SQL literal; for
        /// example a'b becomes a''b. Null stays null, which string.Format renders as empty text.
        /// Only the quote character is changed, so the result is meant only for positions the SQL
        /// fragments wrap in quotes.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Scans a comma-separated list character by character and accepts only quoted literals,
        /// digits, dots, commas, whitespace, single hyphens and an N prefix before a quote. For
        /// example N'X-1', 12.5 passes, while ABC fails at A and 'A1 fails as unterminated. An
        /// empty string passes, because the loop never runs.
        /// </summary>
        private static bool EsListaDeLiterales(string lista)
        {
            // True while the scan is inside a quoted literal. Inside a literal every character is
            // accepted until the closing quote.
            bool enCadena = false;

            for (int i = 0; i < lista.Length; i++)
            {
                char c = lista[i];

                // Within a literal, only a quote changes the state. Any other character, including
                // commas and semicolons, belongs to the value.
                if (enCadena)
                {
                    if (c == '\'')
                    {
                        // Two quotes in a row are an escaped quote, so the second is skipped and
                        // the literal continues. A single quote closes the literal.
                        if (i + 1 < lista.Length && lista[i + 1] == '\'')
                            i++;
                        else
                            enCadena = false;
                    }
                }
                else if (c == '\'')
                    enCadena = true;
                else if (c == 'N' && i + 1 < lista.Length && lista[i + 1] == '\'')
                    continue;
                else if (c == '-' && (i + 1 >= lista.Length || lista[i + 1] != '-'))
                    continue;
                else if (!char.IsWhiteSpace(c) && c != ',' && c != '.' && !char.IsDigit(c))
                    return false;
            }

            // A literal still open at the end of the text makes the list invalid.
            return !enCadena;
        }

        /// <summary>
        /// Checks by name whether a procedure exists. The query text comes from StringLookup
        /// entries, with procedureName placed between the first two. The scalar it returns goes
        /// through Convert.ToBoolean, so the query must yield a value that method accepts.
        /// </summary>
        private bool StoredProcedureExists(string procedureName)
        {
            try
            {
                StringBuilder query = new StringBuilder();
                query.AppendLine(StringLookup.wk(996424836) + procedureName + StringLookup.wk(996424781));
                query.AppendLine(StringLookup.wk(996424830));
                query.AppendLine(StringLookup.wk(996424815));
                query.AppendLine(StringLookup.wk(996424805));
                query.AppendLine(StringLookup.wk(996424724));
                query.AppendLine(StringLookup.wk(996424815));
                return Convert.ToBoolean(SqlHelper.ExecuteScalar(query.ToString(), ConnectionString));
            }
            catch (Exception ex)
            {
                // Only the message is kept. The stack of the original exception is not attached to
                // the new one.
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Deploys the procedure script stored in resources. It runs the script as written when the
        /// procedure is missing, and rewritten to ALTER when it exists, so the procedure can be
        /// replaced without a drop.
        /// </summary>
        public void VerifyStoredProcedureConciliacionPagosSAT()
        {
            try
            {
                if (StoredProcedureExists("usp_PAGOSERP_CONCILIAR"))
                {
                    // The Replace matches only the exact text CREATE PROCEDURE. A script with
                    // other casing or spacing would run unchanged and fail on an existing
                    // procedure.
                    SqlHelper.ExecuteNonQuery(Resources.sp_PAGOSERP_CONCILIAR.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
                }
                else
                {
                    // This is the procedure that Conciliar and ConciliarPagos call by name, so it
                    // has to be deployed before they run.
                    SqlHelper.ExecuteNonQuery(Resources.sp_PAGOSERP_CONCILIAR.ToString(), ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al verificar procedimiento almacenado para realizar conciliación masiva de los datos del SAT. {0}", ex.Message));
            }
        }
        /// <summary>
        /// Same create-or-alter step for the procedure that ConciliarParcialidades executes.
        /// </summary>
        public void VerifyStoredProcedureConciliacionPagosParcialidadSAT()
        {
            try
            {
                if (StoredProcedureExists("usp_REPORTEPARCIALIDADESPAGOS"))
                {
                    SqlHelper.ExecuteNonQuery(Resources.usp_REPORTEPARCIALIDADESPAGOS.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
                }
                else
                {
                    SqlHelper.ExecuteNonQuery(Resources.usp_REPORTEPARCIALIDADESPAGOS.ToString(), ConnectionString);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al verificar procedimiento almacenado para realizar conciliación masiva de los datos del SAT. {0}", ex.Message));
            }
        }
        /// <summary>
        /// Deploys three procedures in turn. An exception on any of them stops the rest, so the
        /// later ones may be left at their previous version.
        /// </summary>
        public void VerifyStoredProcedureConciliacionManual()
        {
            try
            {
                // Each procedure is checked separately, so some can be altered while others are
                // created in the same call.
                if (StoredProcedureExists("usp_CONCILIACIONMANUAL_GETPENDIENTES"))
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETPENDIENTES.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
                else
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETPENDIENTES.ToString(), ConnectionString);

                if (StoredProcedureExists("usp_CONCILIACIONMANUAL_GETSUGERENCIAS"))
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETSUGERENCIAS.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
                else
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_GETSUGERENCIAS.ToString(), ConnectionString);

                if (StoredProcedureExists("usp_CONCILIACIONMANUAL_MAKECONCILIACION"))
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_MAKECONCILIACION.ToString().Replace("CREATE PROCEDURE", "ALTER PROCEDURE"), ConnectionString);
                else
                    SqlHelper.ExecuteNonQuery(Resources.usp_CONCILIACIONMANUAL_MAKECONCILIACION.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al verificar procedimiento almacenado para realizar conciliación masiva de los datos del SAT. {0}", ex.Message));
            }
        }

        /// <summary>
        /// listNoDocumentos is a ready-made SQL list body, such as 'P1','P2', that is placed inside
        /// IN (...). It must pass EsListaDeLiterales before anything is deleted.
        /// </summary>
        public void DeleteByNoDocumentoPago(string listNoDocumentos)
        {
            try
            {
                // The list is written to a text file before any check, so even an empty or
                // rejected list leaves a copy on disk.
                CLS_FileAccess.WriteTextFile("COMPROBANTES_BORRAR", listNoDocumentos);

                // Nothing is deleted when either table name is unresolved or the list is empty,
                // and no error is raised in those cases.
                if (!string.IsNullOrEmpty(headerTableName) && !string.IsNullOrEmpty(detailTableName) && !string.IsNullOrEmpty(listNoDocumentos))
                {
                    // A list containing anything other than literals, digits and separators aborts
                    // the call before any SQL runs.
                    if (!EsListaDeLiterales(listNoDocumentos))
                        throw new Exception("La lista de documentos no tiene un formato válido.");

                    // Detail rows go first, through a join on NoDocumentoPago. Once the headers
                    // are deleted, the join could no longer find those detail rows.
                    SqlHelper.ExecuteScalar(string.Format(@"DELETE {0} FROM {0} INNER JOIN {1} ON {0}.{2}={1}.{2} WHERE {1}.{2} IN ({3})", detailTableName, headerTableName, "NoDocumentoPago", listNoDocumentos), ConnectionString, 0);
                    // Headers are then removed by the same list. Details whose payment number had
                    // no header are left in place by the first statement.
                    SqlHelper.ExecuteScalar(string.Format(@"DELETE {0} FROM {0}  WHERE {0}.{1} IN ({2})", headerTableName, "NoDocumentoPago", listNoDocumentos), ConnectionString, 0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al borrados por número y serie de documento: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Removes all rows of one TipoComprobante from both tables. The detail statement comes
        /// from a StringLookup format that receives the detail table, the escaped type and the
        /// header table.
        /// </summary>
        public void DeleteALL(string tipo)
        {
            try
            {
                if (!string.IsNullOrEmpty(headerTableName) && !string.IsNullOrEmpty(detailTableName))
				{
                        SqlHelper.ExecuteScalar(string.Format(StringLookup.wk(996617851), detailTableName, EscapeSql(tipo), headerTableName), ConnectionString, 0);
                        // The headers are deleted after the details, so the detail statement can
                        // still resolve which payments belong to the type.
                        SqlHelper.ExecuteScalar(string.Format(@"DELETE {0}  WHERE NoDocumentoPago  
    IN ( SELECT NoDocumentoPago FROM {0} WHERE TipoComprobante ='{1}')", headerTableName, EscapeSql(tipo)), ConnectionString, 0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al borrados por número y serie de documento: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Deletes the detail rows of one type within a range. The statement is assembled from
        /// StringLookup fragments that receive the type and both bounds twice, and that also name
        /// the CFD book's header table; its exact filter lives in those fragments.
        /// </summary>
        public void DeleteNoDocumentoPago(string inicio, string final, string Tipo)
        {
            try
            {
                // The CFD book's header table is resolved on every call through MaestraDAL, so
                // MaestraDAL must not be null here.
                string headerTableNameCFD = MaestraDAL.GetHeaderTableName(CLS_CFD_Info.BookName);

                // Both names of this book must be resolved, or the call does nothing.
                if (!string.IsNullOrEmpty(headerTableName) && !string.IsNullOrEmpty(detailTableName))
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendLine(string.Format(@"DELETE {0} FROM {0} INNER JOIN", detailTableName));
                    sb.AppendLine(string.Format(StringLookup.wk(996618068), headerTableName));
                    // The type and both bounds are escaped, because the fragments place them in
                    // quoted positions.
                    sb.AppendLine(string.Format(StringLookup.wk(996618014), EscapeSql(Tipo), EscapeSql(inicio), EscapeSql(final)));
                    sb.AppendLine(StringLookup.wk(996616329));
                    sb.AppendLine(string.Format(StringLookup.wk(996616377), headerTableNameCFD));
                    sb.AppendLine(string.Format(StringLookup.wk(996616258), detailTableName));
                    sb.AppendLine(StringLookup.wk(996616253));
                    sb.AppendLine(string.Format(StringLookup.wk(996616661), EscapeSql(Tipo), EscapeSql(inicio), EscapeSql(final)));
                    sb.AppendLine(string.Format(StringLookup.wk(996616565), headerTableName));
                    sb.AppendLine(StringLookup.wk(996616900));

                    // All fragments are sent as a single batch.
                    SqlHelper.ExecuteScalar(sb.ToString(), ConnectionString, 0);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Error al borrados por número y serie de documento: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Loads every row of both tables with NOLOCK into one DataSet and relates them on IdPago.
        /// </summary>
        public DataSet GetConciliacionPagos(string inicio, string final, string Tipo)
        {
            try
            {
                DataSet datosPago = new DataSet();

                // NOLOCK reads without waiting on locks, so rows being written by a concurrent
                // bulk copy may or may not appear.
                string query = string.Format(@"SELECT * FROM {0} WITH(NOLOCK)", headerTableName);

                datosPago.Tables.Add(SqlHelper.ExecuteDatatable(query, ConnectionString));

                // The header table's name comes from a StringLookup entry. The relation below
                // looks the table up by the same entry, so the two must stay identical.
                datosPago.Tables[0].TableName = StringLookup.wk(996451600);

                query = string.Format(@"SELECT * FROM {0} WITH(NOLOCK)", detailTableName);

                datosPago.Tables.Add(SqlHelper.ExecuteDatatable(query, ConnectionString));

                datosPago.Tables[1].TableName = "PagosConciliadosDetalle";

                // The last argument is false, so no unique or foreign-key constraints are created.
                // Duplicate IdPago values in the header table or detail rows without a header do
                // not make Relations.Add throw.
                DataRelation dr = new DataRelation("PagosConciliadosDetalle", datosPago.Tables[StringLookup.wk(996451600)].Columns["IdPago"], datosPago.Tables["PagosConciliadosDetalle"].Columns["IdPago"], false);

                datosPago.Relations.Add(dr);

                return datosPago;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(Resources.Err_DAL_CLS_PagoConciliado_DAL_GetConciliacionPagos, ex.Message));
            }
        }

        /// <summary>
        /// Realiza la busqueda de todos los pagos que ya no existen en el SAT
        /// </summary>
        /// <returns>Tabla de pagos</returns>
        public DataTable VerificarPagosNoConciliados(string Tipo, string fInicio, string fFin)
        {
            try
            {
                // The CFD book's header table is resolved per call, so MaestraDAL must exist.
                string headerTableNameCFD = MaestraDAL.GetHeaderTableName(CLS_CFD_Info.BookName);

                // Selects detail rows using the same fragments as DeleteNoDocumentoPago, except
                // the one that names the CFD header table. Editing a shared StringLookup entry
                // changes both the select and the delete.
                StringBuilder sb = new StringBuilder();

                sb.AppendLine(string.Format(@"SELECT {0}.* FROM {0} WITH(NOLOCK) INNER JOIN", detailTableName));
                sb.AppendLine(string.Format(StringLookup.wk(996618068), headerTableName));
                // The type and the two date bounds fill the same positions they fill in the
                // delete.
                sb.AppendLine(string.Format(StringLookup.wk(996618014), EscapeSql(Tipo), EscapeSql(fInicio), EscapeSql(fFin)));
                sb.AppendLine(StringLookup.wk(996616329));
                sb.AppendLine(string.Format(StringLookup.wk(996616796), headerTableNameCFD));
                sb.AppendLine(string.Format(StringLookup.wk(996616258), detailTableName));
                sb.AppendLine(string.Format(StringLookup.wk(996616253)));
                sb.AppendLine(string.Format(StringLookup.wk(996616661), EscapeSql(Tipo), EscapeSql(fInicio), EscapeSql(fFin)));

                // The third argument is 0, as in the bulk deletes.
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString, 0);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(Resources.Err_DAL_CLS_PagoConciliado_DAL_VerificarPagosNoConciliados, ex.Message));
            }
        }

        /// <summary>
        /// Obtener los meses de los pagos a conciliar
        /// </summary>
        /// <returns>Objetos de datos</returns>
        public DataTable GetAllMonthsPagosERP(string Tipo)
        {
            try
            {
                // Months are taken from the CFD book's header table, not from the
                // reconciled-payment tables.
                string headerTableNameCFD = MaestraDAL.GetHeaderTableName(CLS_CFD_Info.BookName);

                // Returns null when the CFD table is not registered. ConciliarPagosByMonths treats
                // null like an empty result and reconciles nothing.
                if (!string.IsNullOrEmpty(headerTableNameCFD))
                {
                    // The resulting rows must expose FechaAno and FechaMes columns, because
                    // ConciliarPagosByMonths reads those names to build each month's bounds.
                    return SqlHelper.ExecuteDatatable(string.Format(StringLookup.wk(996616728), headerTableNameCFD, "FechaPago", "FechaPago", StringLookup.wk(996445214), EscapeSql(Tipo)), ConnectionString);
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(Resources.Err_DAL_CLS_PagoConciliado_DAL_GetConciliacionPagos, ex.Message));
            }
        }

        /// <summary>
        /// Returns one date per month from inicio up to, but not including, fin's month; an early
        /// fin day also drops inicio's month. For example, inicio on day 5 of month M and fin on
        /// day 10 of M+3 give M, M+1 and M+2. With inicio on day 15 instead, the result is only M+1
        /// and M+2. Bounds in the same month give an empty list.
        /// </summary>
        private List<DateTime> GetMonthsBetween(DateTime inicio, DateTime fin)
        {
            // Reversed bounds are swapped, so the order of the arguments does not matter.
            if (inicio > fin)
            {
                return GetMonthsBetween(fin, inicio);
            }

            // Converts both dates to a count of months since year zero and subtracts. Day 15 of M
            // and day 10 of M+3 give 3.
            int totalMeses = Math.Abs((fin.Year * 12 + (fin.Month - 1)) - (inicio.Year * 12 + (inicio.Month - 1)));

            // When fin falls on an earlier day of the month than inicio, the last whole month is
            // not complete, so one is removed. In the example, 3 becomes 2.
            if (inicio.AddMonths(totalMeses) > fin || fin.Day < inicio.Day)
            {
                totalMeses--;
            }

            List<DateTime> meses = new List<DateTime>();

            // Dates are produced counting back from fin, so each keeps fin's day, clamped by
            // AddMonths in shorter months. Callers use only Year and Month.
            for (int i = totalMeses; i >= 1; i--)
            {
                meses.Add(fin.AddMonths(-i));
            }
            return meses;
        }

        /// <summary>
        /// Realiza la conciliación de los pagos
        /// </summary>
        public void Conciliar(Hashtable Parameters)
        {
            try
            {
                // Runs the procedure against the system connection, not ConnectionString, and
                // passes 3600 as its last argument. The Hashtable needs the keys Inicio, Final,
                // Tipo, RFCProveedor and one key taken from StringLookup.
                DataTable dtPagosSAT = SqlHelper.GetTableFromStoredProcedure("usp_PAGOSERP_CONCILIAR", Parameters, CONFIG.SystemConnectionString, 3600);

                // A Mensaje column in a non-empty result is how the procedure reports an error.
                // The first row's message becomes the exception text.
                if (dtPagosSAT != null && dtPagosSAT.Columns.Contains("Mensaje") && dtPagosSAT.Rows.Count > 0)
                    throw new Exception(string.Format("Error al obtener los pagos del contribuyente proveedor: {0}", dtPagosSAT.Rows[0]["Mensaje"].ToString()));

                // An empty or null result fires no events and saves nothing.
                if (dtPagosSAT != null && dtPagosSAT.Rows.Count > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                         {
                             StepCustom = "Verificar Datos Pagos SAT",
                             MssgGral = "Aplicando conciliación masiva...",
                             MssgDet = "Conciliación masiva aplicada correctamente."
                         });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Conciliar Base de datos DATASET",
                        MssgGral = "Comparando facturas entre el ERP y el SAT...",
                    });

                    // Parameters must contain Tipo, or ToString on null throws. The table is
                    // changed in place by VerificarPagosSAT, which adds columns and rewrites
                    // values.
                    DataSet dsPagosSATHeDet = VerificarPagosSAT(ref dtPagosSAT, Parameters["Tipo"].ToString());

                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "Verificar Datos Pagos SAT",
                                MssgGral = "Aplicando conciliación masiva...",
                                MssgDet = "Verificación de comprobantes terminada."
                            });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Conciliar Base de datos DATASET",
                        MssgGral = "Guardando el resultado de la conciliación...",
                    });

                    // Saving happens once per call, so every month passed in from
                    // ConciliarPagosByMonths is written in its own set of bulk copies.
                    GuardarPagos(dsPagosSATHeDet);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al intentar conciliar pagos :{0}", ex.Message));
            }
        }

        /// <summary>
        /// Splits a reconciliation into one Conciliar call per month, or per month found in the CFD
        /// book when no range is given. Every call uses the same Tipo and RFC list.
        /// </summary>
        public void ConciliarPagosByMonths(string inicio, string final, string Tipo, string RFCs)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Iniciando el proceso de conciliación...",
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Verificar Datos Pagos SAT",
                    MssgGral = "Aplicando conciliación masiva...",
                    MssgDet = "Obteniendo información comprobantes pendientes a conciliar."
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Conciliar Base de datos DATASET",
                    MssgGral = "Obteniendo información SAT para conciliación...",
                });

                // Both bounds must be non-empty to use the explicit range. Otherwise the months
                // come from GetAllMonthsPagosERP.
                if (!string.IsNullOrEmpty(inicio) && !string.IsNullOrEmpty(final))
                {
                    // Convert.ToDateTime parses with the current culture, so the text must match
                    // that culture's date format.
                    List<DateTime> meses = GetMonthsBetween(Convert.ToDateTime(inicio), Convert.ToDateTime(final));

                    if (meses != null && meses.Count > 0)
                    {
                        // Only the first chunk starts at inicio, and only the last ends at final.
                        // The others span their whole month, from day one to the last day at
                        // midnight.
                        for (int i = 0; i < meses.Count; i++)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "Verificar Datos Pagos SAT",
                                MssgGral = "Aplicando conciliación masiva...",
                                MssgDet = string.Format("Obteniendo información de comprobantes {0}-{1}.", meses[i].Year, meses[i].Month)
                            });

                            Hashtable Parameters = new Hashtable();

                            // For day 5 of M to day 10 of M+3, the list is M, M+1, M+2. The chunks
                            // run from inicio to the end of M, over all of M+1, and from day one
                            // of M+2 to final, which lies in M+3.
                            if (i == 0)
                                Parameters.Add("Inicio", Convert.ToDateTime(inicio).ToString("s"));
                            else
                                Parameters.Add("Inicio", new DateTime(meses[i].Year, meses[i].Month, 1).ToString("s"));

                            // With a single month in the list, both conditions hold for it, so
                            // that one chunk runs from inicio to final.
                            if (i == meses.Count - 1)
                                Parameters.Add("Final", Convert.ToDateTime(final).ToString("s"));
                            else
                            {
                                // DaysInMonth accounts for leap years when it gives the last day.
                                int dias = DateTime.DaysInMonth(meses[i].Year, meses[i].Month);

                                Parameters.Add("Final", new DateTime(meses[i].Year, meses[i].Month, dias).ToString("s"));
                            }

                            Parameters.Add("Tipo", Tipo);
                            Parameters.Add("RFCProveedor", RFCs);
                            // The extra key comes from StringLookup and is always sent empty, in
                            // the same way as in every other call to this procedure.
                            Parameters.Add(StringLookup.wk(996446323), string.Empty);

                            Conciliar(Parameters);
                        }

                    }
                    else
                    {
                        //if it's only one month

                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "Verificar Datos Pagos SAT",
                            MssgGral = "Aplicando conciliación masiva...",
                            MssgDet = "Obteniendo información comprobantes pendientes a conciliar."
                        });

                        // Reached when both bounds fall in the same month and GetMonthsBetween
                        // returns no months. The whole range then goes to the procedure in one
                        // call.
                        Hashtable Parameters = new Hashtable();
                        Parameters.Add("Inicio", Convert.ToDateTime(inicio).ToString("s"));
                        Parameters.Add("Final", Convert.ToDateTime(final).ToString("s"));
                        Parameters.Add("Tipo", Tipo);
                        Parameters.Add("RFCProveedor", RFCs);
                        Parameters.Add(StringLookup.wk(996446323), string.Empty);

                        Conciliar(Parameters);
                    }
                }
                else
                {
                    // Without bounds, every month that the CFD query returns is reconciled in
                    // turn. A null or empty result runs nothing, but the closing event below still
                    // fires.
                    DataTable dtB = GetAllMonthsPagosERP(Tipo);

                    if (dtB != null && dtB.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dtB.Rows)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "Verificar Datos Pagos SAT",
                                MssgGral = "Aplicando conciliación masiva...",
                                MssgDet = string.Format("Obteniendo información comprobantes {0}-{1}.", dr["FechaMes"].ToString(), dr["FechaAno"].ToString())
                            });

                            Hashtable Parameters = new Hashtable();
                            // FechaAno and FechaMes are read as text and converted to int. A
                            // non-numeric value throws and stops the remaining months.
                            Parameters.Add("Inicio", new DateTime(Convert.ToInt32(dr["FechaAno"].ToString()), Convert.ToInt32(dr["FechaMes"].ToString()), 1).ToString("s"));

                            int dias = DateTime.DaysInMonth(Convert.ToInt32(dr["FechaAno"].ToString()), Convert.ToInt32(dr["FechaMes"].ToString()));

                            Parameters.Add("Final", new DateTime(Convert.ToInt32(dr["FechaAno"].ToString()), Convert.ToInt32(dr["FechaMes"].ToString()), dias).ToString("s"));
                            Parameters.Add("Tipo", Tipo);
                            Parameters.Add("RFCProveedor", RFCs);
                            Parameters.Add(StringLookup.wk(996446323), string.Empty);


                            Conciliar(Parameters);
                        }
                    }
                }
                // Fires after all chunks have finished. If a chunk throws, the catch runs instead
                // and this event is skipped.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Iniciando el proceso de conciliación...finalizar",
                });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al intentar conciliar pagos :{0}", ex.Message));
            }
        }

        /// <summary>
        /// Reconciles the whole range in one procedure call instead of month by month.
        /// </summary>
        public void ConciliarPagos(string inicio, string final, string Tipo, string RFC)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Iniciando el proceso de conciliación...",
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Verificar Datos Pagos SAT",
                    MssgGral = "Aplicando conciliación masiva...",
                    MssgDet = "Obteniendo información comprobantes pendientes a conciliar."
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Conciliar Base de datos DATASET",
                    MssgGral = "Obteniendo información SAT para conciliación...",
                });

                // Holds the same five keys that ConciliarPagosByMonths sends.
                Hashtable Parameters = new Hashtable();

                // Both bounds must be present to send a range. Otherwise empty strings are sent
                // for both.
                if (!string.IsNullOrEmpty(inicio) && !string.IsNullOrEmpty(final))
                {
                    DateTime dtInicio = Convert.ToDateTime(inicio);
                    DateTime dtFinal = Convert.ToDateTime(final);
                    // The time of day in the inputs is dropped. The start is sent as the start day
                    // at 00:00:01 and the end as the end day at 23:59:59, both as text.
                    Parameters.Add("Inicio", dtInicio.ToString("yyyy-MM-dd 00:00:01"));
                    Parameters.Add("Final", dtFinal.ToString("yyyy-MM-dd 23:59:59"));
                }
                else
                {
                    Parameters.Add("Inicio", string.Empty);
                    Parameters.Add("Final", string.Empty);
                }

                Parameters.Add("Tipo", Tipo);
                Parameters.Add("RFCProveedor", RFC);
                Parameters.Add(StringLookup.wk(996446323), string.Empty);

                // Runs against the system connection with 3600 as the last argument, as Conciliar
                // does.
                DataTable dtPagosSAT = SqlHelper.GetTableFromStoredProcedure("usp_PAGOSERP_CONCILIAR", Parameters, CONFIG.SystemConnectionString, 3600);

                // A non-empty result with a Mensaje column is treated as the procedure's error
                // report.
                if (dtPagosSAT != null && dtPagosSAT.Columns.Contains("Mensaje") && dtPagosSAT.Rows.Count > 0)
                    throw new Exception(string.Format("Error al obtener los pagos del contribuyente proveedor: {0}", dtPagosSAT.Rows[0]["Mensaje"].ToString()));

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Verificar Datos Pagos SAT",
                    MssgGral = "Aplicando conciliación masiva...",
                    MssgDet = "Conciliación masiva aplicada correctamente."
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Conciliar Base de datos DATASET",
                    MssgGral = "Comparando facturas entre el ERP y el SAT...",
                });
                // Unlike Conciliar, there is no row-count check here. An empty result still goes
                // through verification and GuardarPagos, which then read a folio and schemas but
                // insert no rows.
                DataSet dsPagosSATHeDet = VerificarPagosSAT(ref dtPagosSAT, Tipo);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Verificar Datos Pagos SAT",
                    MssgGral = "Aplicando conciliación masiva...",
                    MssgDet = "Verificación de comprobantes terminada."
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Conciliar Base de datos DATASET",
                    MssgGral = "Guardando el resultado de la conciliación...",
                });

                GuardarPagos(dsPagosSATHeDet);


                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Iniciando el proceso de conciliación...finalizar",
                });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al intentar conciliar pagos :{0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs the partial-payments procedure and reads nothing back. Its effect is only whatever
        /// the procedure itself writes.
        /// </summary>
        public void ConciliarParcialidades()
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Iniciando el proceso de conciliación...",
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Verificar Datos Pagos SAT",
                    MssgGral = "Aplicando conciliación masiva...",
                    MssgDet = "Obteniendo información parcialidades pendientes a conciliar."
                });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Conciliar Base de datos DATASET",
                    MssgGral = "Obteniendo información SAT para conciliación...",
                });

                // The procedure name is passed as the command text, against the system connection,
                // with 24000 as the last argument.
                SqlHelper.ExecuteNonQuery("usp_REPORTEPARCIALIDADESPAGOS", CONFIG.SystemConnectionString, 24000);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Iniciando el proceso de conciliación...finalizar",
                });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al intentar conciliar pagos :{0}", ex.Message));
            }
        }

        /// <summary>
        /// rango holds a [minimum, maximum] pair of days, where a maximum of 0 means no upper
        /// bound. For example, 40 days with [30, 0] is in range, while 40 with [30, 35] is not.
        /// </summary>
        private static bool EnRango(int dias, int[] rango)
        {
            return dias >= rango[0] && (dias <= rango[1] || rango[1] == 0);
        }

        /// <summary>
        /// Counts whole days from the parsed date to midnight today. A date three days earlier at
        /// midnight gives 3; a date later today gives 0, and a future date gives a negative count,
        /// which is below any non-negative minimum.
        /// </summary>
        private static int DiasDesde(object fecha)
        {
            // The value goes through ToString and is parsed again with the current culture, so
            // text that cannot be parsed throws a FormatException.
            return (DateTime.Today - Convert.ToDateTime(fecha.ToString())).Days;
        }

        /// <summary>
        /// Normalises a date cell to the sortable pattern yyyy-MM-ddTHH:mm:ss, or returns empty
        /// text for DBNull or blank cells.
        /// </summary>
        private static string FormatearFechaSAT(object fecha)
        {
            if (fecha == System.DBNull.Value || string.IsNullOrWhiteSpace(fecha.ToString()))
                return string.Empty;

            // A value that cannot be parsed throws a FormatException, which ends the whole
            // verification run.
            return Convert.ToDateTime(Convert.ToString(fecha)).ToString("s");
        }

        /// <summary>
        /// verificar pagos sat y el erp
        /// </summary>
        /// <param name="dtRFC">Lista de pagos obtenido desde la bodega</param>
        /// <returns>dts informacion de pagos sat</returns>
        private DataSet VerificarPagosSAT(ref DataTable dtRFC, string Tipo)
        {
            // Holds one [minimum, maximum] pair per configured template, in configuration order.
            // The checks read positions 3, 4 and 5, so the configuration needs at least six
            // templates before those branches run.
            int[][] infoPagoSAT;

            try
            {
                // Also replaces configERPInfo, so the tolerance and cutoff read below come from
                // the configuration just loaded.
                infoPagoSAT = GetRangosPlantillas();

                // Defaults used only if configERPInfo is missing: a tolerance of 0, and
                // DateTime.MinValue, which the cutoff tests read as no cutoff.
                decimal diferenciaCantidades = 0.0m;
                DateTime fechaEntradaVigor = DateTime.MinValue;
                // Fixed to true in this method, so only fechaEntradaVigor decides whether the
                // cutoff applies.
                bool validarFacturaEnXML = true;

                if (configERPInfo != null)
                {
                    diferenciaCantidades = configERPInfo.DiferenciaCantidades;
                    fechaEntradaVigor = configERPInfo.FechaEntradaVigor;
                }

                #region AgregandoColumnasDataRow

                // Columns.Add throws a DuplicateNameException if the procedure's result already
                // has any of these names, so the same table cannot be verified twice.
                dtRFC.Columns.Add("IdPago", typeof(int));
                dtRFC.Columns.Add("Notificar", typeof(bool));
                dtRFC.Columns.Add("Mensajes");
                dtRFC.Columns.Add("DatosCorrectos", typeof(bool));
                dtRFC.Columns.Add("Plantillas", typeof(string));
                dtRFC.Columns.Add("Errores", typeof(string));
                dtRFC.Columns.Add("MensajesDetalle", typeof(string));
                dtRFC.Columns.Add("Existe", typeof(bool));
                dtRFC.Columns.Add(StringLookup.wk(996619678), typeof(string));

                #endregion

                // Gives every flat row a provisional IdPago equal to its position. AgruparPagos
                // keeps the smallest such value per group, and GuardarPagos later replaces it with
                // a folio.
                int index = 0;

                foreach (DataRow dr in dtRFC.Rows)
                {
                    // A blank payment number becomes --- so that the grouping and the composite
                    // key have a value. GuardarPagos turns it back into empty text before saving.
                    if (dr["NoDocumentoPago"] == System.DBNull.Value || dr["NoDocumentoPago"] == null || string.IsNullOrEmpty(dr["NoDocumentoPago"].ToString()))
                        dr["NoDocumentoPago"] = "---";
                    dr["IdPago"] = index;

                    string errores = string.Empty;
                    string clasificacion = string.Empty;
                    // Each row starts as correct and existing. updateOn, or the later branches,
                    // decide the final flags.
                    dr["DatosCorrectos"] = true;
                    dr["Existe"] = true;

                    // The payment-side checks run only when the tax-authority data says the
                    // document exists. Otherwise the row is handled by the missing-document branch
                    // further down.
                    if (Convert.ToBoolean(dr["ExisteSAT"]))//Resultado del servicio entregado por el SAT 
                    {
                        DateTime fecha;

                        // Unparseable ERP dates are overwritten with a fixed placeholder date, so
                        // later Convert.ToDateTime calls on these columns do not throw.
                        if (!DateTime.TryParse(dr["FechaFacturacion"].ToString(), out fecha))
                            dr["FechaFacturacion"] = Convert.ToDateTime("2000-01-01 00:00:00");
                        if (!DateTime.TryParse(dr["FechaPago"].ToString(), out fecha))
                            dr["FechaPago"] = Convert.ToDateTime("2000-01-01 00:00:00");
                        if (!DateTime.TryParse(dr["FechaRegistro"].ToString(), out fecha))
                            dr["FechaRegistro"] = Convert.ToDateTime("2000-01-01 00:00:00");

                        // The tax-authority dates are normalised to the sortable s pattern, or to
                        // empty text.
                        dr["FechaTimbradoSAT"] = FormatearFechaSAT(dr["FechaTimbradoSAT"]);
                        dr["FechaFacturacionSAT"] = FormatearFechaSAT(dr["FechaFacturacionSAT"]);
                        dr["FechaPagoSAT"] = FormatearFechaSAT(dr["FechaPagoSAT"]);

                        #region VerificacionDeFacturayPago

                        // Without an invoice UUID on the tax-authority side, none of the
                        // comparisons run, and the row is sent to template 6 or 3.
                        if (dr["UUIDFacturaSAT"] != DBNull.Value && !string.IsNullOrEmpty(dr["UUIDFacturaSAT"].ToString()))
                        {
                            // A first absolute difference, for example 1000 against 990, gives 10.
                            // The payment checks below may overwrite it with a converted
                            // difference.
                            if (dr["ImportePagado"] != DBNull.Value && dr["ImportePagadoSAT"] != DBNull.Value)
                            {
                                decimal importePagado = Convert.ToDecimal(dr["ImportePagado"].ToString());
                                decimal importePagadoSAT = Convert.ToDecimal(dr["ImportePagadoSAT"].ToString());

                                dr["DiferenciaPago"] = Math.Abs(importePagado - importePagadoSAT);
                            }

                            if (dr["ImporteFactura"] != DBNull.Value && dr["ImporteFacturaSAT"] != DBNull.Value)
                            {
                                decimal importeFactura = Convert.ToDecimal(dr["ImporteFactura"].ToString());
                                decimal importeFacturaSAT = Convert.ToDecimal(dr["ImporteFacturaSAT"].ToString());

                                dr["DiferenciaFactura"] = Math.Abs(importeFactura - importeFacturaSAT);
                            }

                            // EMITIDO compares the company with the SAT receiver and the
                            // counterparty with the SAT issuer. Any other type compares them the
                            // other way round. All comparisons trim and upper-case both sides.
                            if (Tipo == "EMITIDO")
                            {
                                if (dr["RFCEmpresa"].ToString().Trim().ToUpper() != dr["RFCReceptorSAT"].ToString().Trim().ToUpper()) //RFC Cliente
                                {
                                    // Any non-empty clasificacion marks the row as having a
                                    // discrepancy. After all checks, that sends it to the error
                                    // branch instead of the success branch.
                                    clasificacion = StringLookup.wk(996619682);
                                    errores += StringLookup.wk(996619584);
                                    dr["MensajesDetalle"] += StringLookup.wk(996619550);
                                }
                                if (dr["RFC"].ToString().Trim().ToUpper() != dr["RFCEmisorSAT"].ToString().Trim().ToUpper()) //RFC Proveedor
                                {
                                    clasificacion = StringLookup.wk(996619682);
                                    errores += StringLookup.wk(996619582);
                                    dr["MensajesDetalle"] += StringLookup.wk(996619995);
                                }
                            }
                            else
                            {
                                if (dr["RFCEmpresa"].ToString().Trim().ToUpper() != dr["RFCEmisorSAT"].ToString().Trim().ToUpper()) //RFC Empresa
                                {
                                    clasificacion = StringLookup.wk(996619682);
                                    errores += StringLookup.wk(996619972);
                                    dr["MensajesDetalle"] += StringLookup.wk(996620004);
                                }
                                if (dr["RFC"].ToString().Trim().ToUpper() != dr["RFCReceptorSAT"].ToString().Trim().ToUpper()) //RFC del Proveedor
                                {
                                    clasificacion = StringLookup.wk(996619682);
                                    errores += StringLookup.wk(996619910);
                                    dr["MensajesDetalle"] += StringLookup.wk(996619941);
                                }
                            }

                            #region VerificarInformacionDatosPago

                            // A currency mismatch fills these two messages but never sets
                            // clasificacion. On its own, it adds text without sending the row to
                            // the error branch.
                            String messageDatosPago = string.Empty;
                            String messageMonedaDatosPago = string.Empty;

                            if (dr["Moneda"].ToString().Trim().ToUpper() != dr["MonedaSAT"].ToString().Trim().ToUpper())
                            {
                                messageDatosPago = StringLookup.wk(996618576);
                                messageMonedaDatosPago += string.Format(StringLookup.wk(996618602), "Moneda");
                            }

                            /*importes pagados*/
                            if (!string.IsNullOrEmpty(dr["ImportePagado"].ToString()) && !string.IsNullOrEmpty(dr["ImportePagadoSAT"].ToString()))
                            {
                                // Amounts that are equal as text skip the decimal checks. Text
                                // such as 10.00 against 10.0 goes on to the decimal comparison,
                                // which then finds no difference.
                                if (dr["ImportePagado"].ToString().Trim() != dr["ImportePagadoSAT"].ToString().Trim())
                                {
                                    decimal importePagado = Convert.ToDecimal(dr["ImportePagado"].ToString().Trim());
                                    decimal importePagadoSAT = Convert.ToDecimal(dr["ImportePagadoSAT"].ToString().Trim());
                                    decimal diferencia = Math.Abs(importePagado - importePagadoSAT);
                                    dr["DiferenciaPago"] = diferencia;

                                    // Up to three comparisons run, each only when the previous one
                                    // is over the tolerance: raw amounts, amounts times their
                                    // exchange rates, and amounts with rates derived from the
                                    // payment totals. With tolerance 0.5, 100 at rate 20 against
                                    // 2000 at rate 1 fails the raw check, but the rate check gives
                                    // 0, so the row passes.
                                    if (diferencia > diferenciaCantidades)
                                    {
                                        // TipoCambio must hold a number. Empty text throws a
                                        // FormatException, while an empty SAT rate is taken as 1.
                                        decimal tipoCambio = Convert.ToDecimal(dr["TipoCambio"].ToString().Trim());
                                        decimal tipoCambioSAT = string.IsNullOrEmpty(dr[StringLookup.wk(996460055)].ToString()) ? decimal.One : Convert.ToDecimal(dr[StringLookup.wk(996460055)].ToString().Trim());

                                        diferencia = Math.Abs(importePagado * tipoCambio - importePagadoSAT * tipoCambioSAT);
                                        dr["DiferenciaPago"] = diferencia;

                                        if (diferencia > diferenciaCantidades)
                                        {
                                            string moneda = Convert.ToString(dr["Moneda"]).Trim().ToUpper();
                                            string monedaDR = Convert.ToString(dr["MonedaDR"]).Trim().ToUpper();
                                            string monedaSAT = Convert.ToString(dr["MonedaSAT"]).Trim().ToUpper();
                                            string monedaDRSAT = Convert.ToString(dr["MonedaDRSAT"]).Trim().ToUpper();

                                            // When the payment and invoice currencies differ, the
                                            // ERP rate becomes MontoPago divided by ImportePagado.
                                            // A zero ImportePagado throws a DivideByZeroException
                                            // here, and an invoice currency equal to the
                                            // StringLookup value uses a rate of 1.
                                            if (moneda != monedaDR)
                                                tipoCambio = monedaDR != StringLookup.wk(996618518) ? Convert.ToDecimal(dr["MontoPago"].ToString().Trim()) / importePagado : decimal.One;

                                            decimal importePagadoConversion = importePagado * tipoCambio;

                                            // The SAT side follows the same rule, dividing
                                            // MontoPagoSAT by ImportePagadoSAT.
                                            if (monedaSAT != monedaDRSAT)
                                                tipoCambioSAT = monedaDRSAT != StringLookup.wk(996618518) ? Convert.ToDecimal(Convert.ToString(dr["MontoPagoSAT"])) / importePagadoSAT : decimal.One;

                                            diferencia = Math.Abs(importePagadoConversion - importePagadoSAT * tipoCambioSAT);
                                            dr["DiferenciaPago"] = diferencia;

                                            // Only a difference that survives all three
                                            // comparisons is reported. For example, 100 against 98
                                            // at rate 1 with tolerance 0.5 stays at 2, and the row
                                            // is sent to template 5 or 2 depending on how old
                                            // FechaPago is.
                                            if (diferencia > diferenciaCantidades)
                                            {
                                                errores += StringLookup.wk(996618508);
                                                dr["MensajesDetalle"] += string.Format(StringLookup.wk(996620257), "ImportePagado");
                                                clasificacion = StringLookup.wk(996619682);

                                                // The template range at position 4 decides the
                                                // route: payments whose age in days falls inside it
                                                // get template 5, and all others get template 2.
                                                if (EnRango(DiasDesde(dr["FechaPago"]), infoPagoSAT[4]))
                                                    updateOn(dr, 5);
                                                else
                                                    updateOn(dr, 2);
                                            }
                                            else
                                            {
                                                // The amounts reconcile after conversion, so the
                                                // currency mismatch is no longer reported.
                                                messageDatosPago = string.Empty;
                                                messageMonedaDatosPago = string.Empty;
                                            }
                                        }
                                        else
                                        {
                                            messageDatosPago = string.Empty;
                                            messageMonedaDatosPago = string.Empty;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                // A missing amount on either side adds error text only.
                                // clasificacion stays unchanged, so the row is not marked as a
                                // discrepancy by this alone.
                                if (string.IsNullOrEmpty(dr["ImportePagado"].ToString()))
                                    errores += StringLookup.wk(996619801);
                                if (string.IsNullOrEmpty(dr["ImportePagadoSAT"].ToString()))
                                    errores += StringLookup.wk(996619828);
                            }

                            // Added here, after the amount checks have had the chance to clear the
                            // currency messages.
                            errores += messageDatosPago;
                            dr["MensajesDetalle"] += messageMonedaDatosPago;

                            /*importes factura*/
                            if (dr["ImporteFactura"].ToString().Trim() != dr["ImporteFacturaSAT"].ToString().Trim() &&
                                !string.IsNullOrEmpty(dr["ImporteFactura"].ToString()) && !string.IsNullOrEmpty(dr["ImporteFacturaSAT"].ToString()) && (Convert.ToDecimal(dr["ImporteFactura"].ToString()) > 0))
                            {
                                // Reached only when the invoice amounts differ as text, both are
                                // present and the ERP amount is positive.
                                decimal importeFactura = Convert.ToDecimal(dr["ImporteFactura"].ToString().Trim());
                                decimal importeFacturaSAT = Convert.ToDecimal(dr["ImporteFacturaSAT"].ToString().Trim());
                                // TipoCambioDR must parse as a decimal. An empty SAT rate counts
                                // as 1, and a rate of zero or less leaves its amount unconverted.
                                decimal tipoCambioDR = Convert.ToDecimal(dr["TipoCambioDR"].ToString().Trim());
                                decimal tipoCambioDRSAT = string.IsNullOrEmpty(dr["TipoCambioDRSAT"].ToString()) ? decimal.One : Convert.ToDecimal(dr["TipoCambioDRSAT"].ToString().Trim());
                                decimal importeFacturaConv = tipoCambioDR > 0 ? tipoCambioDR * importeFactura : importeFactura;
                                decimal importeFacturaSATConv = tipoCambioDRSAT > 0 ? tipoCambioDRSAT * importeFacturaSAT : importeFacturaSAT;

                                // Both limits must be exceeded: the converted difference must be
                                // over the tolerance and the raw difference over 10. For example,
                                // 500 against 505 at rate 1 with tolerance 1 is not flagged,
                                // because the raw difference is only 5.
                                if (importeFacturaConv != importeFacturaSATConv && Math.Abs(importeFacturaConv - importeFacturaSATConv) > diferenciaCantidades && Math.Abs(importeFactura - importeFacturaSAT) > 10m)
                                {
                                    clasificacion = StringLookup.wk(996619682);
                                    errores += StringLookup.wk(996620166);
                                    dr["MensajesDetalle"] += string.Format(StringLookup.wk(996620124), "ImporteFactura");
                                }
                            }
                            // The payment method is checked only when the SAT side has one. A
                            // blank ERP value becomes No identificado and is then reported as a
                            // mismatch.
                            if (dr["MetodoPagoSAT"] != DBNull.Value && !string.IsNullOrEmpty(dr["MetodoPagoSAT"].ToString()))
                            {
                                string formaPago = "No identificado";

                                if (dr["MetodoPago"] != System.DBNull.Value &&
                                    !string.IsNullOrWhiteSpace(dr["MetodoPago"].ToString()))
                                {
                                    formaPago = Convert.ToString(dr["MetodoPago"]).Trim();
                                }

                                // This comparison is trimmed but case-sensitive, unlike the RFC
                                // and UUID checks.
                                if (formaPago != Convert.ToString(dr["MetodoPagoSAT"]).Trim())
                                {
                                    clasificacion = StringLookup.wk(996619682);
                                    errores += StringLookup.wk(996620150);
                                    dr["MensajesDetalle"] += string.Format(StringLookup.wk(996620049), "MetodoPago");
                                }
                            }

                            // The invoice UUIDs are compared trimmed and case-insensitively.
                            if (!dr["UUIDFactura"].ToString().Trim().ToUpper().Equals(dr["UUIDFacturaSAT"].ToString().Trim().ToUpper()))
                            {
                                clasificacion = StringLookup.wk(996619682);
                                errores += StringLookup.wk(996618479);
                                dr["MensajesDetalle"] += string.Format(StringLookup.wk(996618377), "UUIDFactura");
                            }

                            #endregion
                        }
                        else
                        {
                            // The invoice exists on the payment side but its SAT UUID is missing,
                            // so the row is marked with a discrepancy.
                            clasificacion = StringLookup.wk(996619682);
                            errores += " UUID de la factura faltante.";

                            // Uses the template range at position 5: template 6 when the payment's
                            // age falls inside it, and template 3 otherwise.
                            if (EnRango(DiasDesde(dr["FechaPago"]), infoPagoSAT[5]))
                                updateOn(dr, 6);
                            else
                                updateOn(dr, 3);
                        }
                        #endregion

                        // With no discrepancy, the row gets the success value, and errores keeps
                        // any earlier informational text such as a currency mismatch. updateOn
                        // then resets the flags to correct and not notified.
                        if (string.IsNullOrWhiteSpace(clasificacion))
                        {
                            clasificacion = StringLookup.wk(996439139);
                            errores = string.IsNullOrWhiteSpace(errores) ? clasificacion : errores;
                            updateOn(dr, 0);

                            // When the column named by this StringLookup entry is true, extra text
                            // is added, and clasificacion becomes the combined error text.
                            if (Convert.ToBoolean(dr[StringLookup.wk(996445942)]))
                            {
                                errores += StringLookup.wk(996618331);
                                clasificacion = errores;
                            }
                        }
                        else
                        {
                            // This parse cannot fail, because an unparseable FechaFacturacion was
                            // already replaced with the placeholder date.
                            DateTime fechaFacturacion = Convert.ToDateTime(dr["FechaFacturacion"].ToString());

                            // Invoices dated before the configured cutoff are set to En revisión
                            // with Existe false. updateOn(0) then resets the flags, so no
                            // notification is sent.
                            if (validarFacturaEnXML && fechaEntradaVigor != DateTime.MinValue && fechaFacturacion < fechaEntradaVigor)
                            {
                                dr["Existe"] = false;
                                clasificacion = StringLookup.wk(996439139);
                                errores = "En revisión";
                                updateOn(dr, 0);
                            }
                            else
                            {
                                // Discrepancies on or after the cutoff get template 5 or 2, using
                                // the position 4 range, as for payment amount differences. A row
                                // flagged by that check earlier gets its template appended a
                                // second time.
                                if (EnRango(DiasDesde(dr["FechaPago"]), infoPagoSAT[4]))
                                    updateOn(dr, 5);
                                else
                                    updateOn(dr, 2);
                            }
                        }

                        // An already notified row is overridden to Actualizar with template 4.
                        // That case also sets ExisteSAT and DatosCorrectos to false.
                        if (Convert.ToBoolean(dr["Notificado"]))
                        {
                            clasificacion = "Actualizar";
                            errores = clasificacion;
                            updateOn(dr, 4);
                        }

                        // When the column named by this StringLookup entry is true, clasificacion
                        // is replaced by another StringLookup value and text is appended.
                        if (Convert.ToBoolean(dr[StringLookup.wk(996444279)]))
                        {
                            clasificacion = StringLookup.wk(996492827);
                            errores += StringLookup.wk(996618441);
                        }

                        // A payment that exists in the SAT data but has no ERP invoice UUID gets
                        // template 2 as well.
                        if (dr["UUIDPagoSAT"] != System.DBNull.Value && !string.IsNullOrEmpty(dr["UUIDPagoSAT"].ToString()) &&
                            (dr["UUIDFactura"] == System.DBNull.Value || string.IsNullOrEmpty(dr["UUIDFactura"].ToString())))
                        {
                            errores += StringLookup.wk(996618534);
                            updateOn(dr, 2);
                        }
                    }
                    else//comprobante no existe en el sat
                    {
                        // Despite its name, this variable holds FechaFacturacion, with the
                        // placeholder date when that value cannot be parsed.
                        DateTime fechaRegistro;

                        if (!DateTime.TryParse(dr["FechaFacturacion"].ToString(), out fechaRegistro))
                        {
                            dr["FechaFacturacion"] = Convert.ToDateTime("2000-01-01 00:00:00");
                            fechaRegistro = Convert.ToDateTime("2000-01-01 00:00:00");
                        }

                        // With no cutoff, or a date on or after it, the row is set to Verificar.
                        // It gets template 4 when its age falls in the position 3 range and
                        // template 1 otherwise; both set Notificar true and ExisteSAT false.
                        if (fechaEntradaVigor == DateTime.MinValue || fechaRegistro >= fechaEntradaVigor)
                        {
                            clasificacion = "Verificar";
                            errores = clasificacion;
                            int dias = (DateTime.Today - fechaRegistro).Days;

                            if (EnRango(dias, infoPagoSAT[3]))
                            {
                                updateOn(dr, 4);
                            }
                            else
                            {
                                updateOn(dr, 1);
                            }
                        }
                        else
                        {
                            // Documents dated before the cutoff get no template. Case 999 marks
                            // them as not existing and not correct, without a notification.
                            dr["Existe"] = false;
                            errores = "En revisión";
                            clasificacion = errores;
                            updateOn(dr, 999);
                        }

                        // An already notified missing document becomes Actualizar, with extra text
                        // and ExisteSAT cleared.
                        if (Convert.ToBoolean(dr["Notificado"]))
                        {
                            clasificacion = "Actualizar";
                            errores += StringLookup.wk(996618259);
                            dr["ExisteSAT"] = 0;
                        }

                        if (Convert.ToBoolean(dr[StringLookup.wk(996444279)]))
                            errores += StringLookup.wk(996618722);
                    }

                    // The composite key is formatted from the payment number and the SAT payment
                    // UUID. GuardarPagos relates headers to details on this key, so rows sharing
                    // both values end up under one header.
                    dr[StringLookup.wk(996619678)] = string.Format(StringLookup.wk(996499098), dr["NoDocumentoPago"].ToString(), dr["UUIDPagoSAT"].ToString());

                    #region NOTIFICACIONES
                    // A row that is now incorrect, but flagged by the StringLookup column, is
                    // reported as Recuperados with its detail messages cleared.
                    if (!Convert.ToBoolean(dr["DatosCorrectos"]) && Convert.ToBoolean(dr[StringLookup.wk(996444569)]))
                    {
                        clasificacion = "Recuperados";
                        errores = StringLookup.wk(996439139);
                        dr["MensajesDetalle"] = string.Empty;
                    }
                    else if (Convert.ToBoolean(dr["DatosCorrectos"]) && Convert.ToBoolean(dr[StringLookup.wk(996444569)]))
                    {
                        // A database lookup runs per row for correct, flagged rows, so large
                        // results make one lookup call per such row.
                        CLS_ConciliacionManualREP_DAL conciliacionDAL = new CLS_ConciliacionManualREP_DAL();

                        //si existe la conciliacion manual del mismo pago se vuelve a registrar como actualizada
                        CLS_ConciliacionManualREP_Info entity = conciliacionDAL.GetEntityObjectByNoDocumentoPago(Convert.ToString(dr["NoDocumentoPago"]), Convert.ToString(dr["UUIDPagoSAT"]), "REGISTRO");
                        // An existing REGISTRO entry for the payment is deleted and inserted again
                        // as ACTUALIZADO. Its Id is reset to 0 so that Insert creates a new
                        // record.
                        if (entity != null && entity.Id > 0)
                        {
                            conciliacionDAL.Delete(entity.Id);
                            entity.Id = 0;
                            entity.Accion = "ACTUALIZADO";
                            conciliacionDAL.Insert(entity);
                        }
                    }
                    #endregion

                    // The final classification and error text are written last, after every
                    // override above has run.
                    dr["Mensajes"] = clasificacion;
                    dr["Errores"] = errores;
                    
                    index++;
                }

                // The flat table, now holding per-row results, is split into grouped headers and
                // details.
                return SepararPagosFacturas(dtRFC);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al obtener los pagos del contribuyente proveedor: {0}", ex.Message));
            }
        }

        private DataSet SepararPagosFacturas(DataTable pagos)
        {
            try
            {
                // pagos itself becomes the header source and loses the detail-only columns. The
                // copy becomes the detail table.
                DataSet resultado = new DataSet();
                // The copy is taken before any column is removed, so the detail table starts with
                // every column of the flat result.
                DataTable detalle = pagos.Copy();
                // The columns are copied into an array first, because removing columns while
                // enumerating the live collection would throw.
                DataColumn[] columnas = new DataColumn[pagos.Columns.Count];
                // Columns that belong only to invoices. Mensajes, Errores and MensajesDetalle are
                // listed here but kept in both tables.
                List<string> columnasDetalle = new List<string>()
                {
                    "SerieFactura",
                    "FolioFactura",
                    "UUIDFactura",
                    "MonedaDR",
                    "TipoCambioDR",
                    "Parcialidad",
                    "Departamento",
                    "ReferenciaERP",
                    "FechaRegistro",
                    "FechaFacturacion",
                    "ImporteFactura",
                    "ImportePagado",
                    "SaldoFactura",
                    "UUIDFacturaSAT",
                    "MonedaDRSAT",
                    "TipoCambioDRSAT",
                    "ImportePagadoSAT",
                    "ImporteFacturaSAT",
                    "DiferenciaFactura",
                    "DiferenciaPago",
                    "Mensajes",
                    "Errores",
                    "MensajesDetalle",
                    "MetodoPago",
                    "MetodoPagoSAT",
                    StringLookup.wk(996444332),
                    StringLookup.wk(996444279),
                    StringLookup.wk(996444211)
                };

                pagos.Columns.CopyTo(columnas, 0);

                foreach (DataColumn c in columnas)
                {
                    if (columnasDetalle.Contains(c.ColumnName))
                    {
                        if (c.ColumnName != "Mensajes" && c.ColumnName != "Errores" && c.ColumnName != "MensajesDetalle")
                        {
                            pagos.Columns.Remove(c.ColumnName);
                        }
                    }
                    else
                    {
                        // Every column not in the invoice list is dropped from the detail table,
                        // unless it is one of these shared keys or flags, such as IdPago,
                        // NoDocumentoPago or the composite key.
                        if (c.ColumnName != "IdCabecero" && c.ColumnName != "IdPago" &&
                            c.ColumnName != "Existe" && c.ColumnName != "NoDocumentoPago" &&
                            c.ColumnName != "Comentarios" && c.ColumnName != "ExisteSAT" &&
                            c.ColumnName != "DatosCorrectos" && c.ColumnName != "ExisteEmpresa" &&
                            c.ColumnName != "Notificado" && c.ColumnName != StringLookup.wk(996617594) &&
                            c.ColumnName != StringLookup.wk(996445920) && c.ColumnName != StringLookup.wk(996445942) &&
                            c.ColumnName != StringLookup.wk(996619678) && c.ColumnName != StringLookup.wk(996444569))
                        {
                            detalle.Columns.Remove(c.ColumnName);
                        }
                    }

                }

                // The header table is the grouped result of AgruparPagos, so it has one row per
                // distinct key. The detail table keeps one row per invoice.
                resultado.Tables.Add(AgruparPagos(pagos));
                resultado.Tables.Add(detalle);

                // GuardarPagos looks the header table up by this same StringLookup entry.
                resultado.Tables[0].TableName = StringLookup.wk(996447274);

                resultado.Tables[1].TableName = "ConciliacionPagos";

                return resultado;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al crear el sl  :{0}", ex.Message));
            }
        }

        private DataTable AgruparPagos(DataTable pagos)
        {
            try
            {
                // Groups the flat rows on every payment-level value. Invoices of one payment
                // collapse into one header row only when all of these values match, including the
                // per-row DatosCorrectos, ExisteSAT and Notificar flags.
                var results =
            from myRow in pagos.AsEnumerable()
            group myRow by new
            {
                // Every column named here, including RFCEmpresaSAT, must exist in the table, or
                // the indexer throws and the grouping fails.
                RFCEmisorSAT = myRow["RFCEmisorSAT"],
                RFCEmpresa = myRow["RFCEmpresa"],
                RFCReceptorSAT = myRow["RFCReceptorSAT"],
                RFCEmpresaSAT = myRow["RFCEmpresaSAT"],
                NombreEmisorSAT = myRow["NombreEmisorSAT"],
                Clave = myRow["Clave"],
                RFC = myRow["RFC"],
                RazonSocial = myRow["RazonSocial"],
                FechaPago = myRow["FechaPago"],
                FormaPago = myRow["FormaPago"],
                Moneda = myRow["Moneda"],
                TipoComprobante = myRow["TipoComprobante"],
                TipoCambio = myRow["TipoCambio"],
                MontoPago = myRow["MontoPago"],
                SeriePago = myRow["SeriePago"],
                FolioPago = myRow["FolioPago"],
                UUIDPago = myRow["UUIDPago"],
                FechaPagoSAT = myRow["FechaPagoSAT"],
                FechaFacturacionSAT = myRow["FechaFacturacionSAT"],
                FechaTimbradoSAT = myRow["FechaTimbradoSAT"],
                MonedaSAT = myRow["MonedaSAT"],
                MontoPagoSAT = myRow["MontoPagoSAT"],
                ExisteSAT = myRow["ExisteSAT"],
                DatosCorrectos = myRow["DatosCorrectos"],
                ExisteEmpresa = myRow["ExisteEmpresa"],
                Notificar = myRow["Notificar"],
                CorreoProveedor = myRow["CorreoProveedor"],
                NoDocumentoPago = myRow["NoDocumentoPago"],
                UUIDPagoSAT = myRow["UUIDPagoSAT"],
                Llave = Convert.ToString(myRow[StringLookup.wk(996619678)])
            }
            into myGroup
            select new
            {
                // The result is built only from this projection, so any header column that must
                // reach the saved table has to appear in both the key and here.
                RFCEmisorSAT = myGroup.Key.RFCEmisorSAT,
                RFCEmpresa = myGroup.Key.RFCEmpresa,
                RFCReceptorSAT = myGroup.Key.RFCReceptorSAT,
                RFCEmpresaSAT = myGroup.Key.RFCEmpresaSAT,
                NombreEmisorSAT = myGroup.Key.NombreEmisorSAT,
                Clave = myGroup.Key.Clave,
                RFC = myGroup.Key.RFC,
                RazonSocial = myGroup.Key.RazonSocial,
                FechaPago = myGroup.Key.FechaPago,
                FormaPago = myGroup.Key.FormaPago,
                Moneda = myGroup.Key.Moneda,
                TipoComprobante = myGroup.Key.TipoComprobante,
                TipoCambio = myGroup.Key.TipoCambio,
                MontoPago = myGroup.Key.MontoPago,
                SeriePago = myGroup.Key.SeriePago,
                FolioPago = myGroup.Key.FolioPago,
                UUIDPago = myGroup.Key.UUIDPago,
                FechaPagoSAT = myGroup.Key.FechaPagoSAT,
                FechaFacturacionSAT = myGroup.Key.FechaFacturacionSAT,
                FechaTimbradoSAT = myGroup.Key.FechaTimbradoSAT,
                MonedaSAT = myGroup.Key.MonedaSAT,
                MontoPagoSAT = myGroup.Key.MontoPagoSAT,
                ExisteSAT = myGroup.Key.ExisteSAT,
                DatosCorrectos = myGroup.Key.DatosCorrectos,
                ExisteEmpresa = myGroup.Key.ExisteEmpresa,
                Notificar = myGroup.Key.Notificar,
                CorreoProveedor = myGroup.Key.CorreoProveedor,
                NoDocumentoPago = myGroup.Key.NoDocumentoPago,
                UUIDPagoSAT = myGroup.Key.UUIDPagoSAT,
                Llave = myGroup.Key.Llave,
                IdPago = myGroup.Min(r => Convert.ToInt32(r["IdPago"]))
            };

                // Properties taken from DataRow cells are typed object, so those columns are typed
                // object. Only Llave is string and IdPago is int.
                DataTable agrupados = GenerateDataTable(results);
                // Renames the key column to the StringLookup name that the detail table carries,
                // so the relation in GuardarPagos can link the two.
                agrupados.Columns["Llave"].ColumnName = StringLookup.wk(996619678);
                return agrupados;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al genear el dtPaging para la lista :{0}", ex.Message));

            }
        }

        private DataTable GenerateDataTable<TSource>(IEnumerable<TSource> data)
        {
            // Reads the public properties of the row type, which for the anonymous type in
            // AgruparPagos are its named members.
            PropertyInfo[] props = typeof(TSource).GetProperties();

            DataTable dt = new DataTable();
            // Columns and cell values both come from the same props array, so each value lands in
            // its own column whatever order reflection returns.
            dt.Columns.AddRange(props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());

            // The sequence is run once through ToList, and each item becomes one row.
            data.ToList().ForEach(
                i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray())
            );

            return dt;
        }

        /// <summary>
        /// Obtener tabla de acuerdo al stored procedure y la lista de parametros
        /// </summary>
        /// <param name="Procedure">Procedimiento almacenado a buscar</param>
        /// <param name="Parameters">Parametros obligatorios para llamar el procedimiento almacenado</param>
        /// <returns>Datatable Objects</returns>
        public DataTable GetDatatableStoreProcedure(string Procedure, Hashtable Parameters)
        {
            try
            {
                // An empty procedure name returns null. Unlike Conciliar, this runs against the
                // instance ConnectionString.
                if (!string.IsNullOrEmpty(Procedure))
                    return SqlHelper.GetTableFromStoredProcedure(Procedure, Parameters, ConnectionString, 3600);
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al obtener el dtPaging para la lista :{0}", ex.Message));

            }
        }

        private int[][] GetRangosPlantillas()
        {
            try
            {
                // Reloads the configuration on every call and stores it in configERPInfo, which
                // VerificarPagosSAT then reads for the tolerance and the cutoff.
                configERPInfo = new ErpConfigRepository().GetFirstConfig();
                // An empty template list gives an empty array, and the position 3, 4 or 5 lookups
                // in VerificarPagosSAT would then throw.
                int[][] rangos = new int[configERPInfo.Plantillas.Count][];
                for (int i = 0; i < configERPInfo.Plantillas.Count; i++)
                {
                    rangos[i] = new int[] { configERPInfo.Plantillas[i].DiasMinimo, configERPInfo.Plantillas[i].DiasMaximo };
                }
                return rangos;
            }
            catch (Exception)
            {
                // Every failure, including a missing configuration, is replaced by one fixed
                // message, and the cause is not kept.
                throw new Exception("Ocurrió un error al leer la configuración de ERP");
            }
        }

        /// <summary>
        /// Resets the row to not notified, existing and correct, then applies the case for id. An
        /// id of 0 or any unlisted value keeps only that reset.
        /// </summary>
        private void updateOn(DataRow dr, int id)
        {
            try
            {
                dr["Notificar"] = false;
                dr["ExisteSAT"] = true;
                dr["DatosCorrectos"] = 1;

                switch (id)
                {
                    case 1:
                        // The template numbers are appended to Plantillas. An initial DBNull
                        // concatenates as empty text, so the first call on a new row gives -1-.
                        dr["Plantillas"] += "-1-";
                        dr["Notificar"] = true;
                        dr["ExisteSAT"] = false;
                        dr["DatosCorrectos"] = false;
                        break;
                    case 2:
                        dr["Plantillas"] += "-2-";
                        dr["Notificar"] = true;
                        dr["DatosCorrectos"] = false;
                        break;
                    case 3:
                        dr["Plantillas"] += "-3-";
                        dr["Notificar"] = true;
                        dr["DatosCorrectos"] = false;
                        break;
                    case 4:
                        dr["Plantillas"] += "-4-";
                        dr["Notificar"] = true;
                        dr["ExisteSAT"] = false;
                        dr["DatosCorrectos"] = false;
                        break;
                    case 5:
                        dr["Plantillas"] += "-5-";
                        dr["Notificar"] = true;
                        dr["DatosCorrectos"] = false;
                        break;
                    case 6:
                        dr["Plantillas"] += "-6-";
                        dr["Notificar"] = true;
                        dr["DatosCorrectos"] = false;
                        break;
                    // Case 999 adds no template and no notification, but still marks the row as
                    // not existing and not correct.
                    case 999:
                        dr["ExisteSAT"] = false;
                        dr["DatosCorrectos"] = false;
                        break;
                }
                //quita el guion del final de la palabra
                if (!string.IsNullOrEmpty(dr["Plantillas"].ToString()))
                    dr["Plantillas"] = dr["Plantillas"].ToString().Remove(dr["Plantillas"].ToString().Length - 1, 1);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Ocurrió un error al actualizar la informacion: {0}", ex.Message));

            }
        }

        public DataTable getPago(string NoDocumentoPago, string UUIDPago)
        {
            try
            {
                // A blank payment number returns null without querying.
                if (string.IsNullOrWhiteSpace(NoDocumentoPago))
                    return null;

                StringBuilder sb = new StringBuilder();
                // The query comes from StringLookup fragments and selects from the header table,
                // filtered by the escaped payment number and SAT payment UUID.
                sb.AppendLine(string.Format(StringLookup.wk(996619229), "NoDocumentoPago", "UUIDPagoSAT", "Mensajes", StringLookup.wk(996455200)));
                sb.AppendLine(string.Format(StringLookup.wk(996619260), headerTableName));
                sb.AppendLine(string.Format(StringLookup.wk(996619241), "IdPago", "NoDocumentoPago", EscapeSql(NoDocumentoPago), "UUIDPagoSAT", EscapeSql(UUIDPago)));
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996446455), ex.Message));
            }
        }

        public DataTable getFacturasPago(string NoDocumentoPago, string UUIDPago)
        {
            try
            {
                // A blank payment number returns null without querying.
                if (string.IsNullOrWhiteSpace(NoDocumentoPago))
                    return null;

                StringBuilder sb = new StringBuilder();
                sb.AppendLine(string.Format(StringLookup.wk(996619188), "NoDocumentoPago", "UUIDFactura", "Mensajes", "Errores", "MensajesDetalle"));
                sb.AppendLine(string.Format(StringLookup.wk(996619260), headerTableName));
                // Joins the header and detail tables on IdPago and filters by the payment number
                // and the SAT UUID. The fragments also receive the DatosCorrectos column name.
                sb.AppendLine(string.Format(StringLookup.wk(996619131), detailTableName));
                sb.AppendLine(string.Format(StringLookup.wk(996619013), "IdPago", "IdPago", "NoDocumentoPago", EscapeSql(NoDocumentoPago), "UUIDPagoSAT", EscapeSql(UUIDPago), "DatosCorrectos"));
                return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996446455), ex.Message));
            }
        }

        /// <summary>
        /// Updates the header row matched by payment number and SAT UUID. The message texts and the
        /// two status values are escaped before they are placed in the fragments.
        /// </summary>
        public int ActualizarMensajesREPConciliado(string NoDocumentoPago, string UUIDPago, string Mensaje, string Errores, string EstatusSAT, string EstatusDatosCorrectos)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine(string.Format(StringLookup.wk(996621540), headerTableName));
                sb.AppendLine(string.Format(StringLookup.wk(996573783), "Mensajes", EscapeSql(Mensaje)));
                sb.AppendLine(string.Format(StringLookup.wk(996573783), StringLookup.wk(996455200), EscapeSql(Errores)));
                sb.AppendLine(string.Format(StringLookup.wk(996573712), "ExisteSAT", EscapeSql(EstatusSAT)));
                sb.AppendLine(string.Format(StringLookup.wk(996573712), "DatosCorrectos", EscapeSql(EstatusDatosCorrectos)));
                sb.AppendLine(string.Format(StringLookup.wk(996621454), StringLookup.wk(996445876)));
                sb.AppendLine(string.Format(StringLookup.wk(996619241), "IdPago", "NoDocumentoPago", EscapeSql(NoDocumentoPago), "UUIDPagoSAT", EscapeSql(UUIDPago)));
                // Returns 1 whenever no exception occurs, whether or not any row matched.
                SqlHelper.ExecuteScalar(sb.ToString(), ConnectionString);
                return 1;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996621503), ex.Message));
            }
        }

        /// <summary>
        /// Updates the detail rows of one invoice within a payment, matched through the header by
        /// payment number, SAT UUID and invoice UUID. It returns 1 on success regardless of how
        /// many rows changed.
        /// </summary>
        public int ActualizarMensajesFacturaREPConciliado(string NoDocumentoPago, string UUIDPago, string UUIDFactura, string Mensaje, string Errores, string EstatusSAT, string EstatusDatosCorrectos)
        {
            try
            {
                // The statement starts with a StringLookup fragment, and the following lines add
                // the SET and join clauses.
                StringBuilder sb = new StringBuilder(StringLookup.wk(996621395));
                sb.AppendLine();
                sb.AppendLine(string.Format(StringLookup.wk(996573783), "Mensajes", EscapeSql(Mensaje)));
                sb.AppendLine(string.Format(StringLookup.wk(996573783), "Errores", EscapeSql(Errores)));
                sb.AppendLine(string.Format(StringLookup.wk(996621438), "MensajesDetalle"));
                sb.AppendLine(string.Format(StringLookup.wk(996573712), "DatosCorrectos", EscapeSql(EstatusDatosCorrectos)));
                sb.AppendLine(string.Format(StringLookup.wk(996573712), "ExisteSAT", EscapeSql(EstatusSAT)));
                sb.AppendLine(string.Format(StringLookup.wk(996621454), StringLookup.wk(996444569)));
                sb.AppendLine(string.Format(StringLookup.wk(996619260), headerTableName));
                sb.AppendLine(string.Format(StringLookup.wk(996621419), detailTableName, "IdPago", "IdPago"));
                sb.AppendLine(string.Format(StringLookup.wk(996621373), "IdPago", "IdPago", "NoDocumentoPago", EscapeSql(NoDocumentoPago), "DatosCorrectos", "UUIDFactura", EscapeSql(UUIDFactura), "UUIDPagoSAT", EscapeSql(UUIDPago)));
                SqlHelper.ExecuteScalar(sb.ToString(), ConnectionString);
                return 1;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996621503), ex.Message));
            }
        }

        /// <summary>
        /// Fills the control columns that AgregarColumnasControl adds: the book id, the current
        /// time as text in a StringLookup pattern, the current user's initials, and the fixed
        /// integers 0, 0 and 1. It must run after those columns exist.
        /// </summary>
        private void AsignarDatosControl(DataRow row, CLS_BookInfo bookInfo)
        {
            row[StringLookup.wk(996471803)] = bookInfo.Id;
            row[StringLookup.wk(996471788)] = DateTime.Now.ToString(StringLookup.wk(996439066));
            row[StringLookup.wk(996471709)] = gUsuario.Iniciales;
            row[StringLookup.wk(996471695)] = 0;
            row[StringLookup.wk(996471741)] = 0;
            row[StringLookup.wk(996471726)] = 1;
        }

        private void GuardarPagos(DataSet dsPagos)
        {
            try
            {
                // Control columns are added before any row is imported, so the rows carry them
                // into the schema tables.
                AgregarColumnasControl(dsPagos.Tables[0]);
                AgregarColumnasControl(dsPagos.Tables[1]);

                // Relations.Add with constraints creates a unique key on the header key column. A
                // repeated key, or a detail key without a header, makes it throw.
                DataRelation relacion = new DataRelation("PagosConciliadosDetalle", dsPagos.Tables[0].Columns[StringLookup.wk(996619678)], dsPagos.Tables[1].Columns[StringLookup.wk(996619678)]);
                dsPagos.Relations.Add(relacion);

                CLS_gMaestraSAT_DAL maestraSAT = new CLS_gMaestraSAT_DAL();
                // Reads the current folio as the first IdPago. Headers in a batch get folio,
                // folio+1, and so on.
                int folio = maestraSAT.GetFolioOnly(BookName);

                CLS_gMaestraSAT_BAL maestraSATBAL = new CLS_gMaestraSAT_BAL();
                // Empty tables with the destination layout, used as the staging tables for the
                // bulk copies.
                DataTable cabeceros = maestraSATBAL.GetTableSchema(BookName, StringLookup.wk(996436818));
                DataTable detalles = maestraSATBAL.GetTableSchema(BookName, StringLookup.wk(996459588));

                CLS_Book book = new CLS_Book();
                CLS_BookInfo bookInfo = book.GetBook(BookName);

                DataTable pagos = dsPagos.Tables[StringLookup.wk(996447274)];
                int pendientes = 0;
                // Rows are flushed every 1000 payments and after the last one. For 2500 payments,
                // that means flushes after payments 1000, 2000 and 2500.
                int tamanoLote = 1000;
                int indice = 0;

                foreach (DataRow pago in pagos.Rows)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Verificar Datos Pagos SAT",
                        MssgGral = "Aplicando conciliación masiva...",
                        MssgDet = string.Format(StringLookup.wk(996621720), indice, pagos.Rows.Count)
                    });

                    if (pendientes < tamanoLote)
                    {
                        // Restores the placeholder payment number to empty text before saving.
                        if (Convert.ToString(pago["NoDocumentoPago"]) == "---")
                            pago["NoDocumentoPago"] = string.Empty;

                        AsignarDatosControl(pago, bookInfo);
                        // Reassigns the provisional IdPago to a folio offset by the position in
                        // the batch.
                        pago["IdPago"] = folio + pendientes;
                        cabeceros.ImportRow(pago);

                        int numeroFactura = 0;
                        foreach (DataRow factura in pago.GetChildRows(relacion))
                        {
                            numeroFactura++;
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "Verificar Datos Pagos SAT",
                                MssgGral = string.Format(StringLookup.wk(996621749), indice, pagos.Rows.Count),
                                MssgDet = string.Format(StringLookup.wk(996621651), numeroFactura)
                            });

                            AsignarDatosControl(factura, bookInfo);
                            // Each invoice takes its header's new IdPago, so the saved detail rows
                            // point at the folio and not at the provisional id.
                            factura["IdPago"] = pago["IdPago"];
                            detalles.ImportRow(factura);
                            Thread.Sleep(1);
                        }

                        Thread.Sleep(1);
                        pendientes++;
                    }

                    // Flushes when the batch is full or when this is the last payment.
                    if (pendientes == tamanoLote || pagos.Rows.Count == indice + 1)
                    {
                        // GetFolio is called with the number of headers in the batch, then the
                        // folio is read again as the start for the next batch.
                        folio = pendientes;
                        maestraSAT.GetFolio(BookName, folio);
                        folio = maestraSAT.GetFolioOnly(BookName);

                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "Verificar Datos Pagos SAT",
                            MssgGral = "Aplicando conciliación masiva...",
                            MssgDet = string.Format(StringLookup.wk(996604899))
                        });
                        // Headers are written before details, each in its own transaction. A
                        // failure writing the details therefore leaves the committed headers in
                        // place.
                        InsertarMasivo(ref cabeceros, cabeceros, headerTableName);

                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "Verificar Datos Pagos SAT",
                            MssgGral = "Aplicando conciliación masiva...",
                            MssgDet = string.Format(StringLookup.wk(996621684))
                        });
                        InsertarMasivo(ref detalles, detalles, detailTableName);

                        // InsertarMasivo has already cleared both staging tables, so the next
                        // batch starts empty.
                        pendientes = 0;
                    }

                    indice++;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996621595), ex.Message));
            }
        }

        /// <summary>
        /// Adds ten control columns named by StringLookup entries. Columns.Add throws on a
        /// duplicate name, so this runs once on each fresh table.
        /// </summary>
        private void AgregarColumnasControl(DataTable tabla)
        {
            tabla.Columns.Add(StringLookup.wk(996482266), typeof(int));
            tabla.Columns.Add(StringLookup.wk(996471803), typeof(int));
            tabla.Columns.Add(StringLookup.wk(996471788), typeof(DateTime));
            tabla.Columns.Add(StringLookup.wk(996482252), typeof(DateTime));
            tabla.Columns.Add(StringLookup.wk(996471709), typeof(string));
            tabla.Columns.Add(StringLookup.wk(996482299), typeof(string));
            tabla.Columns.Add(StringLookup.wk(996482283), typeof(bool));
            tabla.Columns.Add(StringLookup.wk(996471695), typeof(int));
            tabla.Columns.Add(StringLookup.wk(996471741), typeof(int));
            tabla.Columns.Add(StringLookup.wk(996471726), typeof(int));
        }

        private string InsertarMasivo(ref DataTable datos, DataTable esquema, string tablaDestino)
        {
            try
            {
                // Each call opens its own connection and transaction, so every batch and table is
                // committed independently.
                using (SqlConnection connection = new SqlConnection(ConnectionString))
                {
                    connection.Open();

                    using (SqlTransaction transaction = connection.BeginTransaction())
                    {
                        using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection, SqlBulkCopyOptions.Default, transaction))
                        {
                            bulkCopy.DestinationTableName = tablaDestino;
                            // The whole table goes in one batch. With zero rows the size is 0,
                            // which SqlBulkCopy treats as a single batch.
                            bulkCopy.BatchSize = datos.Rows.Count;
                            // The timeout is 9999 seconds.
                            bulkCopy.BulkCopyTimeout = 9999;

                            // Every destination column is mapped by name. A source column missing
                            // from datos is added empty, so the mapping does not fail on it.
                            foreach (DataColumn column in esquema.Columns)
                            {
                                bulkCopy.ColumnMappings.Add(column.ColumnName, column.ColumnName);

                                if (!datos.Columns.Contains(column.ColumnName))
                                    datos.Columns.Add(column.ColumnName, column.DataType);
                            }

                            try
                            {
                                bulkCopy.WriteToServer(datos);
                                // Commits only after every row is written; any failure rolls back
                                // the whole batch.
                                transaction.Commit();
                            }
                            catch (Exception ex)
                            {
                                transaction.Rollback();
                                throw new Exception(string.Format(StringLookup.wk(996605239), ex.Message));
                            }

                            bulkCopy.Close();
                        }
                    }

                    connection.Close();
                }

                // Clears the rows but keeps the columns, so GuardarPagos can refill the same
                // tables for the next batch.
                datos.Clear();
                // Always returns empty text; errors are reported only by exceptions.
                return string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996605239), ex.Message));
            }
        }

        public DataTable GetStatusProveedorByRFC(string RFC, decimal tolerancia)
        {
            try
            {
                // Without a header table name, the throw below runs, and the catch then wraps that
                // message again.
                if (!string.IsNullOrEmpty(headerTableName))
                {
                    StringBuilder sb = new StringBuilder(StringLookup.wk(996621572));
                    sb.AppendLine();
                    sb.AppendLine(StringLookup.wk(996622031));
                    // The RFC is escaped and inserted twice, through different fragments.
                    sb.AppendLine(string.Format(StringLookup.wk(996622070), EscapeSql(RFC)));
                    sb.AppendLine(string.Format(StringLookup.wk(996621981), headerTableName));
                    sb.AppendLine(StringLookup.wk(996622015));
                    sb.AppendLine(StringLookup.wk(996621941));
                    sb.AppendLine(string.Format(StringLookup.wk(996621851), headerTableName));
                    sb.AppendLine(string.Format(StringLookup.wk(996621830), detailTableName));
                    sb.AppendLine(StringLookup.wk(996622278));
                    sb.AppendLine(string.Format(StringLookup.wk(996622310), EscapeSql(RFC)));
                    sb.AppendLine(StringLookup.wk(996622217));
                    sb.AppendLine(StringLookup.wk(996622255));
                    sb.AppendLine(StringLookup.wk(996622241));
                    sb.AppendLine(StringLookup.wk(996622153));
                    sb.AppendLine(StringLookup.wk(996622102));
                    sb.AppendLine(StringLookup.wk(996620506));
                    sb.AppendLine(StringLookup.wk(996620382));
                    // The tolerance is formatted with the current culture, so its decimal
                    // separator follows the thread culture in the SQL text.
                    sb.AppendLine(string.Format(StringLookup.wk(996620370), tolerancia));
                    sb.AppendLine(StringLookup.wk(996620749));
                    sb.AppendLine(StringLookup.wk(996620789));
                    sb.AppendLine(StringLookup.wk(996620700));
                    sb.AppendLine(StringLookup.wk(996620675));
                    sb.AppendLine(StringLookup.wk(996620667));
                    sb.AppendLine(StringLookup.wk(996620571));
                    return SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                }

                throw new Exception(string.Format(StringLookup.wk(996628804), BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format(StringLookup.wk(996465871), ex.Message));
            }
        }

        #endregion
    }
}

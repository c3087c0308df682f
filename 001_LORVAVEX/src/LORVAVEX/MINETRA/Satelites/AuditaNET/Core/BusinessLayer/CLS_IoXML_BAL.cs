/*
 * Maps CFDI invoice XML, in its 3.2 and 3.3 object models, onto the application's master, detail,
 * tax, payment and foreign-trade records. GetXMLInfo and GetXMLInfo3_3 take most fields from an
 * already deserialized Comprobante. They read stamp date, issue date and UUID from ActualDataSet,
 * which IsValid fills, so IsValid must first run on the same invoice. Those two methods rebuild
 * static lists of taxes, payments, related documents and foreign-trade data. The local-tax setters
 * then append to the tax lists, and the Get methods hand the lists out. The static
 * CreategComprobanteObject methods parse their own copy of the XML into a detailed record.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Xml;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
    using CLS_gComprobanteInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo;
    using CLS_gComprobanteDetalleInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteDetalleInfo;
    using CLS_ImpuestoProducto_Info = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_ImpuestoProducto_Info;
    using EVRERA = LORVAVEX.PROCNASA;

    /// <summary>
    /// Derives from CLS_IoXMLBAL. Each instance carries its own configuration (GralConfig,
    /// AgrupacionesList, FacturakInfo) and an event-log helper, while the parsed collections live
    /// in static members shared by every instance.
    /// </summary>
    public class CLS_IoXML_BAL : CLS_IoXMLBAL
    {
        public DataSet ActualDataSet2;
        /// <summary>
        /// Static, so every instance and thread shares one list. Each GetXMLInfo or GetXMLInfo3_3
        /// call replaces it, and SetTrasladosLocales33 and SetTrasladosLocales32 then append to it.
        /// Two imports running at the same time would overwrite each other's results.
        /// </summary>
        private static List<CLS_ImpuestosTrasladosInfo> impuestosTrasladados;
        /// <summary>
        /// Shared the same way as the transfer list; replaced by each parse call and appended to by
        /// SetRetencionesLocales33.
        /// </summary>
        private static List<CLS_ImpuestosRetencionesInfo> impuestosRetenidos;
        /// <summary>
        /// Reset on every GetXMLInfo and GetXMLInfo3_3 call. Only the 3.3 path adds entries, one
        /// per Pago node, so after a 3.2 call the list is empty.
        /// </summary>
        private static List<CLS_PagoSATInfo> pagos;
        /// <summary>
        /// Replaced for every Pago node in GetXMLInfo3_3, so after the call it lists only the
        /// documents of the last Pago; each payment's own Documentos list keeps its documents.
        /// </summary>
        private static List<CLS_DoctoRelacionadoSATInfo> doctosRelacionados;
        /// <summary>
        /// Replaced for every Pago node like DoctosRelacionados, so it ends with the tax summaries
        /// of the last Pago only; each payment's own Impuestos list keeps its summaries.
        /// </summary>
        private static List<CLS_ImpuestosSATInfo> impuestosPago;
        /// <summary>
        /// This list and trasladosPago are not assigned by the parse methods in this class; they
        /// hold only what is set through RetencionesPago and TrasladosPago.
        /// </summary>
        private static List<CLS_RetencionSATInfo> retencionesPago;
        private static List<CLS_TrasladoSATInfo> trasladosPago;
        /// <summary>
        /// Only set through gCFDIRelacionados; GetCFDIRelacionados returns whatever was assigned
        /// there, or null.
        /// </summary>
        private static List<CLS_gCFDIRelacionado_SATInfo> cfdiRelacionados;
        private static List<CLS_MercanciaSATInfo> comercioExteriorMercancia;
        /// <summary>
        /// Holds the foreign-trade record currently being filled. Each matching complement element
        /// replaces it before it is added to ComercioExteriorList. It is not cleared at the start
        /// of a call, so when no complement matches it still holds what an earlier call left.
        /// </summary>
        public static CLS_ComercioExteriorSATInfo ComercioExterior = null;
        /// <summary>
        /// Reset by both GetXMLInfo variants, then receives one entry per matching complement
        /// element in document order.
        /// </summary>
        private static List<CLS_ComercioExteriorSATInfo> comercioExteriorList;
        /// <summary>
        /// When set, both GetXMLInfo variants use it instead of querying CLS_GeneralConfig_BAL on
        /// every call. Its TipoFecha decides whether the stamp date or the issue date sets Año and
        /// Mes.
        /// </summary>
        private CLS_GeneralConfig_Info gralConfig = null;
        /// <summary>
        /// When non-null, the master record's group id is looked up in this list. When null, each
        /// parse asks CLS_AgrupacionesSAT_BAL for the unclassified group instead.
        /// </summary>
        private List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo> agrupacionesList = null;

        // Facturak info
        private LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo facturakInfo = null;
        private List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_CompConInfo> companyList = null;

        /// <summary>
        /// Bitacora para registro de eventos importantes
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo BitacoraInfo = new MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
        /// <summary>
        /// Saves the log entries written by SetTrasladosLocales33. Its connection string is read
        /// from the global configuration once, when this instance is created, not at each save.
        /// </summary>
        private CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL { ConnectionString = EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK };

        /// <summary>
        /// Does no setup; callers assign ConnectionString, GralConfig and AgrupacionesList
        /// afterwards through their properties, before parsing.
        /// </summary>
        public CLS_IoXML_BAL()
        {
        }

        /// <summary>
        /// These static properties expose the static lists directly, so a list assigned or changed
        /// through them is exactly what every instance and the Get methods at the end of the class
        /// return.
        /// </summary>
        public static List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados { get => impuestosTrasladados; set => impuestosTrasladados = value; }
        public static List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos { get => impuestosRetenidos; set => impuestosRetenidos = value; }
        public static List<CLS_PagoSATInfo> Pagos { get => pagos; set => pagos = value; }
        public static List<CLS_DoctoRelacionadoSATInfo> DoctosRelacionados { get => doctosRelacionados; set => doctosRelacionados = value; }
        public static List<CLS_ImpuestosSATInfo> ImpuestosPago { get => impuestosPago; set => impuestosPago = value; }
        public static List<CLS_RetencionSATInfo> RetencionesPago { get => retencionesPago; set => retencionesPago = value; }
        public static List<CLS_TrasladoSATInfo> TrasladosPago { get => trasladosPago; set => trasladosPago = value; }
        public static List<CLS_gCFDIRelacionado_SATInfo> gCFDIRelacionados { get => cfdiRelacionados; set => cfdiRelacionados = value; }
        public static List<CLS_MercanciaSATInfo> ComercioExteriorMercancia { get => comercioExteriorMercancia; set => comercioExteriorMercancia = value; }
        public static List<CLS_ComercioExteriorSATInfo> ComercioExteriorList { get => comercioExteriorList; set => comercioExteriorList = value; }
        /// <summary>
        /// Assigning this lets repeated imports reuse one configuration object instead of reading
        /// it from the database per invoice.
        /// </summary>
        public CLS_GeneralConfig_Info GralConfig { get => gralConfig; set => gralConfig = value; }
        /// <summary>
        /// A non-null value switches the group lookup from the database call to a search of this
        /// list.
        /// </summary>
        public List<Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo> AgrupacionesList { get => agrupacionesList; set => agrupacionesList = value; }
        public CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo FacturakInfo { get => facturakInfo; set => facturakInfo = value; }
        public List<Zalrevik.Core.EntityObjects.CLS_CompConInfo> CompanyList { get => companyList; set => companyList = value; }

        /// <summary>
        /// Loads a 3.2 object model from the file and forwards it to the next overload with a new
        /// master record. The ref parameter is passed on by value, so the caller's variable is
        /// never reassigned. A non-null object is filled in place, while a null one stays null and
        /// the log data goes to an object the caller never sees.
        /// </summary>
        public MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo GetXMLInfo(string FilePath, ref MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo BitacoraInfo)
        {
            // LoadFromFile is evaluated as an argument, so any exception it throws escapes before
            // the next overload's try block starts and no log data is written for it.
            // ActualDataSet must still hold this invoice, filled earlier by IsValid.
            return this.GetXMLInfo(new MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo(), MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FilePath), BitacoraInfo);
        }

        /// <summary>
        /// Método generar la información del maestro a partir de un xml
        /// </summary>
        public MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo GetXMLInfo(MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo gMaestraInfo, MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobante, MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo BitacoraInfo)
        {
            // The parameter hides the BitacoraInfo field. All logging in this method fills the
            // object passed in, or this local replacement when null, and the field itself is
            // untouched.
            if (BitacoraInfo == null)
            {
                BitacoraInfo = new MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
            }
            // Configuration is queried only when GralConfig is unset, and the local gralConfig
            // hides the field of the same name. These lines run before the try block, so a failing
            // query throws without being logged.
            CLS_GeneralConfig_BAL genConfigBAL = new CLS_GeneralConfig_BAL { ConnectionString = ConnectionString };
            CLS_GeneralConfig_Info gralConfig = (this.GralConfig != null) ? this.GralConfig : genConfigBAL.GetGeneralConfigInfo();
            DateTime fechaTemp = new DateTime();
            try
            {
                // Throws into the catch below, so a null object is logged with the resource
                // message and rethrown. The finally block still runs, with a master record whose
                // uuid is unset.
                if (comprobante == null)
                {
                    throw new Exception(Resources.Language.MSG_IS_NOT_COMPROBANTE_TYPE);
                }

                // Turns a null serie into an empty string on the caller's own object, so the
                // change is visible after the call.
                comprobante.serie = comprobante.serie == null ? string.Empty : comprobante.serie;

                gMaestraInfo.VersionCFDI = comprobante.version;
                // The type is the enum member name in lower case, which is also one of the two
                // keys used to find the unclassified group further down.
                gMaestraInfo.TipoComprobante = comprobante.tipoDeComprobante.ToString().ToLower();
                gMaestraInfo.Serie = comprobante.serie;
                gMaestraInfo.Folio = comprobante.folio;
                // Stamp data comes from ActualDataSet, not from the object model. The TFD table
                // and its first row must exist: DataTableCollection returns null for a missing
                // name, so the lookup throws and the error is logged. This first parse only
                // validates the text; the stored value is set in the branch below.
                fechaTemp = DateTime.Parse(this.ActualDataSet.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_FTIMBRADO].ToString());
                if (!string.IsNullOrEmpty(fechaTemp.ToString(Resources.Language.FORMATO_FECHA_HORA)))
                {
                    // DateTimeOffset.Parse honours an offset in the text and then converts to UTC.
                    // For example, 2021-03-01T10:00:00-06:00 is stored as 16:00 UTC on the same
                    // day. Text without an offset is taken as local time before the conversion.
                    gMaestraInfo.FechaTimbrado = DateTimeOffset.Parse(ActualDataSet.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_FTIMBRADO].ToString(), null).UtcDateTime;
                }
                else
                {
                    // This branch uses DateTime.Parse, which yields a local-time value and does no
                    // UTC conversion.
                    gMaestraInfo.FechaTimbrado = DateTime.Parse(this.ActualDataSet.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_FTIMBRADO].ToString());
                }
                // The issue date gets the same parse-then-convert handling, read from the first
                // row of the comprobante table using resource names for both table and column.
                fechaTemp = DateTime.Parse(this.ActualDataSet.Tables[Resources.Language.CFDI_COMPROBANTE].Rows[0][Resources.Language.COMPROBANTE_FECHA].ToString());
                if (!string.IsNullOrEmpty(fechaTemp.ToString(Resources.Language.FORMATO_FECHA_HORA)))
                {
                    gMaestraInfo.FechaFacturacion = DateTimeOffset.Parse(ActualDataSet.Tables[Resources.Language.CFDI_COMPROBANTE].Rows[0][Resources.Language.COMPROBANTE_FECHA].ToString(), null).UtcDateTime;
                }
                else
                {
                    gMaestraInfo.FechaFacturacion = DateTime.Parse(this.ActualDataSet.Tables[Resources.Language.CFDI_COMPROBANTE].Rows[0][Resources.Language.COMPROBANTE_FECHA].ToString());
                }
                gMaestraInfo.RFCEmisor = comprobante.Emisor.rfc;
                gMaestraInfo.RFCReceptor = comprobante.Receptor.rfc;
                gMaestraInfo.Subtotal = Convert.ToDouble(comprobante.subTotal);
                gMaestraInfo.Total = Convert.ToDouble(comprobante.total);
                gMaestraInfo.Descuento = Convert.ToDouble(comprobante.descuento);
                // The UUID also comes from the TFD row. The finally block uses it to build both
                // log file names, so a failure before this line leaves those names built from an
                // unset value.
                gMaestraInfo.uuid = this.ActualDataSet.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_UUID].ToString();
                // Iva is the sum of the IVA transfer amounts only. For example, transfers of IVA
                // 160.00, IEPS 30.00 and IVA 16.00 give 176.0. With no transfers it stays 0.
                gMaestraInfo.Iva = 0.0;
                if (comprobante.Impuestos.Traslados.Count > 0)
                {
                    foreach (var impuestoTras in comprobante.Impuestos.Traslados)
                    {
                        if (impuestoTras.impuesto == MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA)
                        {
                            gMaestraInfo.Iva += Convert.ToDouble(impuestoTras.importe);
                        }
                    }
                }

                // Chooses the date that drives Año and Mes. It is the stamp date when TipoFecha
                // equals the TIMBRE resource value or is null or empty, otherwise the issue date.
                // For example, with the default setting, stamped 2021-01-01 and issued 2020-12-31
                // gives Año 2021 and January's name from GetMonthName.
                fechaTemp = string.Equals(gralConfig.TipoFecha, Resources.Language.TIMBRE) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : (string.IsNullOrEmpty(gralConfig.TipoFecha)) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : gMaestraInfo.FechaFacturacion;
                gMaestraInfo.RazonSocialEmisor = comprobante.Emisor.nombre;
                gMaestraInfo.RazonSocialReceptor = comprobante.Receptor.nombre;
                gMaestraInfo.Año = fechaTemp.Year;
                gMaestraInfo.Mes = GetMonthName(fechaTemp);
                gMaestraInfo.Moneda = !string.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : string.Empty;
                // The exchange rate defaults to 1 and is replaced only when TipoCambio holds text
                // that parses as a number.
                gMaestraInfo.TipoDeCambio = 1;

                if (!string.IsNullOrEmpty(comprobante.TipoCambio))
                {
                    // A rate equal to the PESOS resource text is swapped for the TIPO_CAMBIO
                    // resource text before parsing. The swap is written back onto the caller's
                    // comprobante.
                    if (comprobante.TipoCambio == Resources.Language.PESOS)
                    {
                        comprobante.TipoCambio = Resources.Language.TIPO_CAMBIO;
                    }
                    if (double.TryParse(comprobante.TipoCambio, out double r))
                    {
                        gMaestraInfo.TipoDeCambio = Convert.ToDouble(comprobante.TipoCambio);
                    }
                }
                gMaestraInfo.FormaDePago = !string.IsNullOrEmpty(comprobante.formaDePago) ? comprobante.formaDePago : string.Empty;
                gMaestraInfo.MetodoDePago = !string.IsNullOrEmpty(comprobante.metodoDePago) ? comprobante.metodoDePago : string.Empty;
                gMaestraInfo.LugarExpedicion = !string.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : string.Empty;
                // Origen feeds both the unclassified-group lookup below and the log entry's Origen
                // in the finally block.
                gMaestraInfo.Origen = this.GetComprobanteOrigen(comprobante);
                if (this.AgrupacionesList != null)
                {
                    // Matches a group whose Descripcion, upper-cased, equals the
                    // AGRUPACION_CLASIFICADO_DEPARTAMENTO resource text. With no match,
                    // AgrupacionId keeps whatever value the master record already had.
                    var Agrupacion = this.AgrupacionesList.Find(x => MINETRA.Satelites.AuditaNET.Core.Resources.Language.AGRUPACION_CLASIFICADO_DEPARTAMENTO.Equals(x.Descripcion.ToUpper()));
                    if (Agrupacion != null)
                    {
                        gMaestraInfo.AgrupacionId = Agrupacion.Id;
                    }
                }
                else
                {
                    // Without a list, the unclassified group for this origin and type is fetched
                    // on every call, and its Id is read directly from the result.
                    var agrsat = new CLS_AgrupacionesSAT_BAL();
                    gMaestraInfo.AgrupacionId = agrsat.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante).Id;
                }
                // Reached only when every field above has been read; any earlier exception skips
                // it and goes to the catch block.
                gMaestraInfo.IsValid = true;

                // Obtener los impuestos trasladados
                ImpuestosTrasladados = new List<CLS_ImpuestosTrasladosInfo>();
                // Obtener los impuestos retenidos
                ImpuestosRetenidos = new List<CLS_ImpuestosRetencionesInfo>();
                // Each transfer becomes a row with zero ids, the enum name as tax name, and rate
                // and amount parsed from their text into float. Values with more digits than float
                // keeps are rounded; for example 1234567.89 is stored as about 1234568.
                for (int i = 0; i < comprobante.Impuestos.Traslados.Count; i++)
                {
                    String impuesto = comprobante.Impuestos.Traslados[i].impuesto.ToString();
                    float tasa = float.Parse(comprobante.Impuestos.Traslados[i].tasa.ToString());
                    float importe = float.Parse(comprobante.Impuestos.Traslados[i].importe.ToString());
                    CLS_ImpuestosTrasladosInfo trasladoInfo = new CLS_ImpuestosTrasladosInfo();
                    trasladoInfo.Id = 0;
                    trasladoInfo.IdComprobante = 0;
                    trasladoInfo.impuesto = impuesto;
                    trasladoInfo.tasa = tasa;
                    trasladoInfo.importe = importe;
                    ImpuestosTrasladados.Add(trasladoInfo);
                }
                // Withholdings are copied the same way, without a rate. Both lists were just
                // replaced, so nothing from an earlier invoice remains in them.
                for (int i = 0; i < comprobante.Impuestos.Retenciones.Count; i++)
                {
                    String impuesto = comprobante.Impuestos.Retenciones[i].impuesto.ToString();
                    float importe = float.Parse(comprobante.Impuestos.Retenciones[i].importe.ToString());
                    CLS_ImpuestosRetencionesInfo retencionInfo = new CLS_ImpuestosRetencionesInfo();
                    retencionInfo.Id = 0;
                    retencionInfo.IdComprobante = 0;
                    retencionInfo.impuesto = impuesto;
                    retencionInfo.importe = importe;
                    ImpuestosRetenidos.Add(retencionInfo);
                }

                /* Obtener la información de Comercio Exterior */
                Pagos = new List<CLS_PagoSATInfo>();
                // Reset per call so the list holds only this invoice's foreign-trade data. The
                // null and count check lets invoices without complements skip the loop entirely.
                ComercioExteriorList = new List<CLS_ComercioExteriorSATInfo>();
                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count > 0)
                {

                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        // Only elements whose qualified name equals the ComercioExterior10 catalog
                        // constant are read; every other complement element is skipped here.
                        if (element.Name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Complemento.ComercioExterior10)
                        {
                            // Each matching element gets a fresh ComercioExterior in the static
                            // field, replacing the one from any earlier element or call.
                            ComercioExteriorMercancia = new List<CLS_MercanciaSATInfo>();
                            ComercioExterior = new CLS_ComercioExteriorSATInfo();
                            string name;

                            foreach (XmlAttribute atributo in element.Attributes)
                            {
                                // Attribute names are lower-cased before the switch, so a catalog
                                // constant can only match if it is written in lower case.
                                // Attributes that are not listed are ignored.
                                name = atributo.Name.ToLower();
                                switch (name)
                                {
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CertificadoOrigen:
                                        // Convert.ToInt32 and Convert.ToDecimal throw on text that
                                        // is not a number in the current culture, and that aborts
                                        // the whole parse through the catch block.
                                        ComercioExterior.CertificadoOrigen = Convert.ToInt32(atributo.Value);
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.ClaveDePedimento:
                                        ComercioExterior.ClaveDePedimento = atributo.Value;
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Incoterm:
                                        ComercioExterior.Incoterm = atributo.Value;
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.MotivoTraslado:
                                        ComercioExterior.MotivoTraslado = atributo.Value;
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumCertificadoOrigen:
                                        ComercioExterior.NumCertificadoOrigen = atributo.Value;
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroExportadorConfiable:
                                        ComercioExterior.NumeroExportadorConfiable = atributo.Value;
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Subdivision:
                                        ComercioExterior.Subdivision = Convert.ToInt32(atributo.Value);
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.TipoCambioUSD:
                                        ComercioExterior.TipoCambioUSD = Convert.ToDecimal(atributo.Value);
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.TipoOperacion:
                                        ComercioExterior.TipoOperacion = atributo.Value;
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.TotalUSD:
                                        ComercioExterior.TotalUSD = Convert.ToDecimal(atributo.Value);
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Version:
                                        ComercioExterior.Version = atributo.Value;
                                        break;
                                    case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Observaciones:
                                        ComercioExterior.Observaciones = atributo.Value;
                                        break;
                                }
                            }

                            // GetElementsByTagName searches all descendants by qualified name, so
                            // this literal only matches an emisor written with the cce prefix; the
                            // other sections use catalog constants instead.
                            foreach (XmlNode domicilio in element.GetElementsByTagName("cce:Emisor"))
                            {
                                var emisor = new CLS_EmisorSATInfo();
                                // Only the CURP attribute is kept from the emisor node itself; its
                                // address comes from its children.
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();

                                    if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CURP)
                                    {
                                        emisor.Curp = datos.Value;
                                    }
                                }
                                // Address attributes come from child nodes whose name equals the
                                // Domicilio constant. That name is compared exactly, without the
                                // lower-casing applied to attribute names.
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Domicilio)
                                    {
                                        foreach (XmlAttribute datoDom in domicilio2.Attributes)
                                        {

                                            name = datoDom.Name.ToLower();
                                            switch (name)
                                            {
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Calle:
                                                    emisor.Domicilio.Calle = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroExterior:
                                                    emisor.Domicilio.NumeroExterior = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroInterior:
                                                    emisor.Domicilio.NumeroInterior = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Colonia:
                                                    emisor.Domicilio.Colonia = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Localidad:
                                                    emisor.Domicilio.Localidad = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Referencia:
                                                    emisor.Domicilio.Referencia = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Municipio:
                                                    emisor.Domicilio.Municipio = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Estado:
                                                    emisor.Domicilio.Estado = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Pais:
                                                    emisor.Domicilio.Pais = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CodigoPostal:
                                                    emisor.Domicilio.CodigoPostal = datoDom.Value;
                                                    break;
                                            }
                                            // The emisor is attached from inside the address
                                            // attribute loop. It therefore reaches
                                            // ComercioExterior only when a Domicilio child with at
                                            // least one attribute exists, and with several emisor
                                            // nodes the last one attached is kept.
                                            if (emisor != null)
                                            {
                                                ComercioExterior.Emisor = emisor;
                                            }
                                        }
                                    }
                                }
                            }

                            // Owner nodes are matched by the Propietario catalog constant, and
                            // their NumRegIdTrib and ResidenciaFiscal attributes are read.
                            foreach (XmlNode domicilio in element.GetElementsByTagName(EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Propietario))
                            {
                                var propietario = new CLS_PropietarioSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();

                                    if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumRegIdTrib)
                                    {
                                        propietario.NumRegIdTrib = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.ResidenciaFiscal)
                                    {
                                        propietario.ResidenciaFiscal = datos.Value;
                                    }
                                }
                            }

                            // Receptor nodes are handled like the emisor but also keep
                            // NumRegIdTrib. They are likewise attached only through a Domicilio
                            // child that has attributes.
                            foreach (XmlNode domicilio in element.GetElementsByTagName(EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Receptor))
                            {
                                var receptor = new CLS_ReceptorSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();

                                    if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CURP)
                                    {
                                        receptor.Curp = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumRegIdTrib)
                                    {
                                        receptor.NumRegIdTrib = datos.Value;
                                    }
                                }
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Domicilio)
                                    {
                                        foreach (XmlAttribute datoDom in domicilio2.Attributes)
                                        {

                                            name = datoDom.Name.ToLower();
                                            switch (name)
                                            {
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Calle:
                                                    receptor.Domicilio.Calle = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroExterior:
                                                    receptor.Domicilio.NumeroExterior = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroInterior:
                                                    receptor.Domicilio.NumeroInterior = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Colonia:
                                                    receptor.Domicilio.Colonia = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Localidad:
                                                    receptor.Domicilio.Localidad = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Referencia:
                                                    receptor.Domicilio.Referencia = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Municipio:
                                                    receptor.Domicilio.Municipio = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Estado:
                                                    receptor.Domicilio.Estado = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Pais:
                                                    receptor.Domicilio.Pais = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CodigoPostal:
                                                    receptor.Domicilio.CodigoPostal = datoDom.Value;
                                                    break;
                                            }
                                            if (receptor != null)
                                            {
                                                ComercioExterior.Receptor = receptor;
                                            }
                                        }
                                    }
                                }
                            }

                            // Recipient nodes keep CURP, NumRegIdTrib, RFC and name. They follow
                            // the same attachment rule as emisor and receptor.
                            foreach (XmlNode domicilio in element.GetElementsByTagName(EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Destinatario))
                            {
                                var destinatario = new CLS_DestinatarioSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();
                                    if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CURP)
                                    {
                                        destinatario.Curp = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumRegIdTrib)
                                    {
                                        destinatario.NumRegIdTrib = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.RFC)
                                    {
                                        destinatario.Rfc = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Nombre)
                                    {
                                        destinatario.Nombre = datos.Value;
                                    }
                                }
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Domicilio)
                                    {
                                        foreach (XmlAttribute datoDom in domicilio2.Attributes)
                                        {

                                            name = datoDom.Name.ToLower();
                                            switch (name)
                                            {
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Calle:
                                                    destinatario.Domicilio.Calle = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroExterior:
                                                    destinatario.Domicilio.NumeroExterior = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroInterior:
                                                    destinatario.Domicilio.NumeroInterior = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Colonia:
                                                    destinatario.Domicilio.Colonia = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Localidad:
                                                    destinatario.Domicilio.Localidad = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Referencia:
                                                    destinatario.Domicilio.Referencia = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Municipio:
                                                    destinatario.Domicilio.Municipio = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Estado:
                                                    destinatario.Domicilio.Estado = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Pais:
                                                    destinatario.Domicilio.Pais = datoDom.Value;
                                                    break;
                                                case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CodigoPostal:
                                                    destinatario.Domicilio.CodigoPostal = datoDom.Value;
                                                    break;
                                            }
                                            if (destinatario != null)
                                            {
                                                ComercioExterior.Destinatario = destinatario;
                                            }
                                        }
                                    }
                                }
                            }

                            // Each goods node becomes one entry of ComercioExterior.Mercancias,
                            // even when none of its attributes match. The three numeric attributes
                            // use Convert.ToDecimal and throw on bad text.
                            foreach (XmlNode domicilio in element.GetElementsByTagName(EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Mercancia))
                            {
                                var mercancia = new CLS_MercanciaSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();
                                    if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NoIdentificacion)
                                    {
                                        mercancia.NoIdentificacion = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.FraccionArancelaria)
                                    {
                                        mercancia.FraccionArancelaria = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.CantidadAduana)
                                    {
                                        mercancia.CantidadAduana = Convert.ToDecimal(datos.Value);
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.UnidadAduana)
                                    {
                                        mercancia.UnidadAduana = datos.Value;
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.ValorUnitarioAduana)
                                    {
                                        mercancia.ValorUnitarioAduana = Convert.ToDecimal(datos.Value);
                                    }
                                    else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.ValorDolares)
                                    {
                                        mercancia.ValorDolares = Convert.ToDecimal(datos.Value);
                                    }
                                }
                                // Every child named after the DescipcionEspecifica constant adds
                                // one description, so a goods item can carry several.
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.DescipcionEspecifica)
                                    {
                                        var desc = new CLS_DescipcionEspecificaSATInfo();
                                        foreach (XmlAttribute aux in domicilio2.Attributes)
                                        {
                                            name = aux.Name.ToLower();
                                            if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Marca)
                                            {
                                                desc.Marca = aux.Value;
                                            }
                                            else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.Modelo)
                                            {
                                                desc.Modelo = aux.Value;
                                            }
                                            else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.SubModelo)
                                            {
                                                desc.SubModelo = aux.Value;
                                            }
                                            else if (name == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Comprobante.NumeroSerie)
                                            {
                                                desc.NumeroSerie = aux.Value;
                                            }
                                        }
                                        mercancia.DescripcionesEspecificas.Add(desc);
                                    }
                                }
                                ComercioExterior.Mercancias.Add(mercancia);
                            }
                            // Each parsed element is appended, so an invoice with two matching
                            // complement elements yields two entries.
                            if (ComercioExterior != null)
                            {
                                ComercioExteriorList.Add(ComercioExterior);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Records the failure text and the current time, then rethrows. Callers receive a
                // plain Exception that carries only the message text, not the original exception
                // type.
                BitacoraInfo.Message = ex.Message;
                BitacoraInfo.FechaDeEvento = DateTime.Now;
                BitacoraInfo.FechaImportacion = DateTime.Now;
                throw new Exception(ex.Message);
            }
            finally
            {
                // Runs on success and failure alike. It builds both file names from the uuid,
                // which is still unset if the failure came before the uuid was read.
                BitacoraInfo.FileName = string.Format(Resources.Language.CFDXMLFILENAME, gMaestraInfo.uuid);
                // These date-only values overwrite the full timestamps the catch block wrote, so a
                // logged failure shows the day but not the time.
                BitacoraInfo.FechaImportacion = DateTime.Now.Date;
                // gMaestraInfo.XML is not assigned in this method, so the log shows real XML only
                // when the caller filled it beforehand.
                BitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? Resources.Language.MESSAGE_NO_INFORMATION : gMaestraInfo.XML;
                BitacoraInfo.FullFileName = String.Format(Resources.Language.CFDXMLFILENAME, gMaestraInfo.uuid);
                // An empty origin, as left by a failure before GetComprobanteOrigen ran, is logged
                // as the ORIGEN_INTERNO resource text.
                BitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? Resources.Language.ORIGEN_INTERNO : gMaestraInfo.Origen;
                BitacoraInfo.FechaDeEvento = DateTime.Now.Date;
                // Web imports log the ORIGEN_INTERNO text as the user and the web event text.
                // Other imports log the global user's login and the desktop event text.
                BitacoraInfo.Usuario = IsWebImporting ? Resources.Language.ORIGEN_INTERNO : EVRERA.GLOBAL.gUsuario.Login;
                BitacoraInfo.Evento = IsWebImporting ? BitacoraInfo.TXT_CFDIMPORTADO_WEB : BitacoraInfo.TXT_CFDIMPORTADO;
            }

            // Returns the same object that was passed in, now filled. On failure nothing is
            // returned, because the catch rethrows.
            return gMaestraInfo;
        }

        /// <summary>
        /// Upper-cases the type text and maps the listed names to lower-case values; any other text
        /// is simply lower-cased. For example, "Nomina" gives "traslado" and "I" gives "i". A null
        /// argument throws.
        /// </summary>
        public string getTipoComprobante(string tipo)
        {
            string retTipo = string.Empty;

            switch (tipo.ToUpper())
            {
                case "INGRESO":
                    retTipo = "ingreso";
                    break;
                case "EGRESO":
                    retTipo = "egreso";
                    break;
                case "TRASLADO":
                    retTipo = "traslado";
                    break;
                case "PAGO":
                    retTipo = "pago";
                    break;
                // A payroll type is reported as traslado rather than under a value of its own.
                case "NOMINA":
                    retTipo = "traslado";
                    break;
                default:
                    retTipo = tipo.ToLower();
                    break;
            }

            return retTipo;
        }

        /// <summary>
        /// 3.3 counterpart of GetXMLInfo, with the same precondition that ActualDataSet holds this
        /// invoice and the same logging through the BitacoraInfo parameter. It adds payment
        /// complements, a discount fallback from the lines, and a CartaPorte complement read into
        /// the foreign-trade structure.
        /// </summary>
        public MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo GetXMLInfo3_3(MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo gMaestraInfo, Comprobante comprobante, MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo BitacoraInfo)
        {
            // As in the 3.2 path, the parameter hides the BitacoraInfo field, and a null argument
            // gets a local object that the caller never sees.
            if (BitacoraInfo == null)
            {
                BitacoraInfo = new MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
            }
            // Configuration is resolved before the try block, so a failing configuration query is
            // not logged.
            CLS_GeneralConfig_BAL genConfigBAL = new CLS_GeneralConfig_BAL { ConnectionString = ConnectionString };
            CLS_GeneralConfig_Info gralConfig = (this.GralConfig != null) ? this.GralConfig : genConfigBAL.GetGeneralConfigInfo();
            DateTime fechaTemp = new DateTime();
            try
            {
                if (comprobante == null)
                {
                    throw new Exception(Resources.Language.MSG_IS_NOT_COMPROBANTE_TYPE);
                }

                // As in the 3.2 path, a null Serie becomes empty on the caller's object.
                comprobante.Serie = comprobante.Serie == null ? string.Empty : comprobante.Serie;

                gMaestraInfo.VersionCFDI = comprobante.Version;
                // Unlike the 3.2 path, the type goes through getTipoComprobante, so the enum name
                // is mapped and not only lower-cased.
                gMaestraInfo.TipoComprobante = getTipoComprobante(comprobante.TipoDeComprobante.ToString());
                gMaestraInfo.Serie = comprobante.Serie;
                gMaestraInfo.Folio = comprobante.Folio;
                // Table and column names here come from the TFD catalog constants instead of the
                // Resources.Language ones used for 3.2. The parse and UTC conversion work as in
                // GetXMLInfo.
                fechaTemp = DateTime.Parse(this.ActualDataSet.Tables[EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD].Rows[0][EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD_FTIMBRADO].ToString());
                if (!string.IsNullOrEmpty(fechaTemp.ToString(Resources.Language.FORMATO_FECHA_HORA)))
                {
                    gMaestraInfo.FechaTimbrado = DateTimeOffset.Parse(ActualDataSet.Tables[EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD].Rows[0][EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD_FTIMBRADO].ToString(), null).UtcDateTime;
                }
                else
                {
                    gMaestraInfo.FechaTimbrado = DateTime.Parse(this.ActualDataSet.Tables[EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD].Rows[0][EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD_FTIMBRADO].ToString());
                }
                // The issue-date column is the literal Fecha, read from the first row of the
                // comprobante table.
                fechaTemp = DateTime.Parse(this.ActualDataSet.Tables[Resources.Language.CFDI_COMPROBANTE].Rows[0]["Fecha"].ToString());
                if (!string.IsNullOrEmpty(fechaTemp.ToString(Resources.Language.FORMATO_FECHA_HORA)))
                {
                    gMaestraInfo.FechaFacturacion = DateTimeOffset.Parse(ActualDataSet.Tables[Resources.Language.CFDI_COMPROBANTE].Rows[0]["Fecha"].ToString(), null).UtcDateTime;
                }
                else
                {
                    gMaestraInfo.FechaFacturacion = DateTime.Parse(this.ActualDataSet.Tables[Resources.Language.CFDI_COMPROBANTE].Rows[0]["Fecha"].ToString());
                }
                gMaestraInfo.RFCEmisor = comprobante.Emisor.Rfc;
                gMaestraInfo.RFCReceptor = comprobante.Receptor.Rfc;
                gMaestraInfo.Subtotal = Convert.ToDouble(comprobante.SubTotal);
                gMaestraInfo.Total = Convert.ToDouble(comprobante.Total);
                gMaestraInfo.Descuento = Convert.ToDouble(comprobante.Descuento);
                // The UUID is read with the catalog constants too; it names the log files in the
                // finally block.
                gMaestraInfo.uuid = this.ActualDataSet.Tables[EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD].Rows[0][EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteTimbreFiscalDigital.TFD_UUID].ToString();
                gMaestraInfo.Iva = 0.0;
                if (comprobante.Impuestos.Traslados.Count > 0)
                {
                    foreach (var impuestoTras in comprobante.Impuestos.Traslados)
                    {
                        // Transfers are compared by the string form of their tax code against the
                        // Iva catalog constant, and the matching amounts are summed into Iva.
                        if (impuestoTras.Impuesto.ToString() == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.Iva)
                        {
                            gMaestraInfo.Iva += Convert.ToDouble(impuestoTras.Importe);
                        }
                    }
                }
                // Same date choice as in GetXMLInfo: the stamp date unless TipoFecha is set to
                // something other than the TIMBRE resource text.
                fechaTemp = string.Equals(gralConfig.TipoFecha, Resources.Language.TIMBRE) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : (string.IsNullOrEmpty(gralConfig.TipoFecha)) ? Convert.ToDateTime(gMaestraInfo.FechaTimbrado) : gMaestraInfo.FechaFacturacion;
                gMaestraInfo.RazonSocialEmisor = comprobante.Emisor.Nombre;
                gMaestraInfo.RazonSocialReceptor = comprobante.Receptor.Nombre;
                gMaestraInfo.Año = fechaTemp.Year;
                gMaestraInfo.Mes = GetMonthName(fechaTemp);
                gMaestraInfo.Moneda = !string.IsNullOrEmpty(comprobante.Moneda) ? comprobante.Moneda : string.Empty;
                gMaestraInfo.TipoDeCambio = 1;

                // Uses TipoCambio's string form. If that parses as a double, the value replaces
                // the default of 1; otherwise the default stays.
                var tCambio = comprobante.TipoCambio;
                if (!string.IsNullOrEmpty(tCambio.ToString()))
                {
                    tCambio = comprobante.TipoCambio;
                    if (double.TryParse(tCambio.ToString(), out double r))
                    {
                        gMaestraInfo.TipoDeCambio = Convert.ToDouble(comprobante.TipoCambio);
                    }
                }
                gMaestraInfo.FormaDePago = !string.IsNullOrEmpty(comprobante.FormaPago) ? comprobante.FormaPago : string.Empty;
                gMaestraInfo.MetodoDePago = !string.IsNullOrEmpty(comprobante.MetodoPago) ? comprobante.MetodoPago : string.Empty;
                gMaestraInfo.LugarExpedicion = !string.IsNullOrEmpty(comprobante.LugarExpedicion) ? comprobante.LugarExpedicion : string.Empty;
                // The origin comes from the 3.3 variant of the lookup and is also part of the
                // unclassified-group key.
                gMaestraInfo.Origen = this.GetComprobanteOrigen3_3(comprobante);
                if (this.AgrupacionesList != null)
                {
                    var Agrupacion = this.AgrupacionesList.Find(x => MINETRA.Satelites.AuditaNET.Core.Resources.Language.AGRUPACION_CLASIFICADO_DEPARTAMENTO.Equals(x.Descripcion.ToUpper()));
                    if (Agrupacion != null)
                    {
                        gMaestraInfo.AgrupacionId = Agrupacion.Id;
                    }
                }
                else
                {
                    // Here a null group from the lookup is tolerated and leaves AgrupacionId
                    // unchanged.
                    var agrsat = new CLS_AgrupacionesSAT_BAL();
                    MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo agrupacion = new MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo();
                    agrupacion = agrsat.GetAgrupacionSinClasificar(gMaestraInfo.Origen, gMaestraInfo.TipoComprobante);
                    if (agrupacion != null)
                    {
                        gMaestraInfo.AgrupacionId = agrupacion.Id;
                    }
                }
                gMaestraInfo.IsValid = true;

                // Obtener los impuestos trasladados
                impuestosTrasladados = new List<CLS_ImpuestosTrasladosInfo>();
                // Obtener los impuestos retenidos
                impuestosRetenidos = new List<CLS_ImpuestosRetencionesInfo>();
                // Each transfer's tax code is turned into a display name through the catalog. The
                // IEPS, Iva and ISR codes map to their Name constants, and any other code leaves
                // the name empty.
                for (int i = 0; i < comprobante.Impuestos.Traslados.Count; i++)
                {
                    string nombreImp = string.Empty;
                    switch (comprobante.Impuestos.Traslados[i].Impuesto.ToString())
                    {
                        case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IEPS:
                            nombreImp = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IEPSName;
                            break;
                        case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.Iva:
                            nombreImp = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IVAName;
                            break;
                        case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.ISR:
                            nombreImp = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.ISRName;
                            break;
                        default:
                            break;
                    }
                    // The factor type is stored as text on the row, and its upper-cased form
                    // decides whether a rate is read at all.
                    var TipoFactor = comprobante.Impuestos.Traslados[i].TipoFactor;
                    var tipoFactor = TipoFactor.ToString();

                    float tasa;
                    // A factor matching the IMPUESTOS_RETENIDOS resource value stores rate 0
                    // without reading TasaOCuota. Any other factor parses the rate, so a rate
                    // whose text does not parse throws.
                    if (tipoFactor.ToUpper() == MINETRA.Satelites.AuditaNET.Core.Resources.Language.IMPUESTOS_RETENIDOS) // Exento no tiene tasaOCuota
                        tasa = 0;
                    else
                        tasa = float.Parse(comprobante.Impuestos.Traslados[i].TasaOCuota.ToString());

                    // The amount goes through its string form and float.Parse, as in the 3.2 path,
                    // so large amounts lose digits beyond float precision.
                    float importe = float.Parse(comprobante.Impuestos.Traslados[i].Importe.ToString());
                    CLS_ImpuestosTrasladosInfo trasladoInfo = new CLS_ImpuestosTrasladosInfo();
                    trasladoInfo.Id = 0;
                    trasladoInfo.IdComprobante = 0;
                    trasladoInfo.impuesto = nombreImp;
                    trasladoInfo.tasa = tasa;
                    trasladoInfo.importe = importe;
                    trasladoInfo.tipoFactor = tipoFactor;
                    impuestosTrasladados.Add(trasladoInfo);
                }
                // Withholdings use the same code-to-name mapping, through the transfer catalog
                // constants, and carry no rate or factor.
                for (int i = 0; i < comprobante.Impuestos.Retenciones.Count; i++)
                {
                    string nombreImp = string.Empty;
                    switch (comprobante.Impuestos.Retenciones[i].Impuesto.ToString())
                    {
                        case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IEPS:
                            nombreImp = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IEPSName;
                            break;
                        case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.Iva:
                            nombreImp = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IVAName;
                            break;
                        case EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.ISR:
                            nombreImp = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.ISRName;
                            break;
                        default:
                            break;
                    }
                    float importe = float.Parse(comprobante.Impuestos.Retenciones[i].Importe.ToString());
                    CLS_ImpuestosRetencionesInfo retencionInfo = new CLS_ImpuestosRetencionesInfo();
                    retencionInfo.Id = 0;
                    retencionInfo.IdComprobante = 0;
                    retencionInfo.impuesto = nombreImp;
                    retencionInfo.importe = importe;
                    impuestosRetenidos.Add(retencionInfo);
                }

                // When the header discount is exactly 0, the line discounts are summed instead;
                // lines with 10.00 and 5.50 give 15.5. A non-zero header discount is kept and the
                // lines are not read.
                if (gMaestraInfo.Descuento == 0)
                {
                    for (int i = 0; i < comprobante.Conceptos.Count; i++)
                    {
                        gMaestraInfo.Descuento = gMaestraInfo.Descuento + Convert.ToDouble(comprobante.Conceptos[i].Descuento);
                    }
                }
                // parcialidades
                Pagos = new List<CLS_PagoSATInfo>();
                // Pagos was just reset, so after this block it holds only this invoice's payments.
                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count > 0)
                {
                    // Only elements prefixed pago10 or pago20, or with no prefix at all, are
                    // searched for payments; any other prefix is skipped.
                    string[] compnamespaces = { "pago10", "pago20" };
                    string compNom = string.Empty;

                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        compNom = element.Prefix;
                        if (compnamespaces.Contains(compNom) || compNom == string.Empty)
                        {
                            // A known prefix becomes the tag prefix pago10: or pago20:. An empty
                            // prefix stays empty, so bare names are searched.
                            if (compNom != string.Empty)
                            {
                                compNom = compNom + ":";
                            }
                            else
                                compNom = string.Empty;

                            XmlNodeList pagoSAT = element.GetElementsByTagName(compNom + "Pago");
                            // Falls back to unprefixed Pago tags when the prefixed search finds
                            // none.
                            if (pagoSAT.Count == 0)
                            {
                                pagoSAT = element.GetElementsByTagName("Pago");
                            }
                            foreach (XmlNode nodePago in pagoSAT)
                            {
                                // One payment record per Pago node; attributes are matched by
                                // lower-cased name, stored as raw text, and unknown ones are
                                // dropped.
                                CLS_PagoSATInfo pagoInfo = new CLS_PagoSATInfo();
                                foreach (XmlAttribute atributo in nodePago.Attributes)
                                {
                                    var name = atributo.Name.ToLower();
                                    switch (name)
                                    {
                                        // FechaPago is kept as text. A value whose first five
                                        // characters are -0001 gets that text replaced with 1753
                                        // everywhere it occurs, so -0001-11-30T00:00:00 becomes
                                        // 1753-11-30T00:00:00. Shorter values are stored
                                        // unchanged.
                                        case "fechapago":
                                            //facturación 3.3 es obligatorio
                                            if (atributo.Value.ToString().Length > 4 && string.Equals(atributo.Value.ToString().Substring(0, 5), "-0001"))
                                            {
                                                pagoInfo.FechaPago = atributo.Value.ToString().Replace(@"-0001", @"1753");
                                            }
                                            else
                                            {
                                                pagoInfo.FechaPago = atributo.Value;
                                            }
                                            break;
                                        case "formadepagop":
                                            pagoInfo.FormaDePagoP = atributo.Value;
                                            break;
                                        case "monedap":
                                            pagoInfo.MonedaP = atributo.Value;
                                            break;
                                        case "tipocambiop":
                                            pagoInfo.TipoCambioP = atributo.Value;
                                            break;
                                        case "monto":
                                            pagoInfo.Monto = atributo.Value;
                                            break;
                                        case "numoperacion":
                                            pagoInfo.NumOperacion = atributo.Value;
                                            break;
                                        case "rfcemisorctaord":
                                            pagoInfo.RfcEmisorCtaOrd = atributo.Value;
                                            break;
                                        case "nombancoordext":
                                            pagoInfo.NomBancoOrdExt = atributo.Value;
                                            break;
                                        case "ctaordenante":
                                            pagoInfo.CtaOrdenante = atributo.Value;
                                            break;
                                        case "rfcemisorctaben":
                                            pagoInfo.RfcEmisorCtaBen = atributo.Value;
                                            break;
                                        case "ctabeneficiario":
                                            pagoInfo.CtaBeneficiario = atributo.Value;
                                            break;
                                        case "tipocadpago":
                                            pagoInfo.TipoCadPago = atributo.Value;
                                            break;
                                        case "certpago":
                                            pagoInfo.CertPago = atributo.Value;
                                            break;
                                        case "cadpago":
                                            pagoInfo.CadPago = atributo.Value;
                                            break;
                                        case "sellopago":
                                            pagoInfo.SelloPago = atributo.Value;
                                            break;
                                        default:
                                            break;
                                    }
                                }

                                // Documents are collected per payment on pagoInfo.Documentos. The
                                // static DoctosRelacionados is reset for every payment and so ends
                                // with the last payment's documents only.
                                pagoInfo.Documentos = new List<MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_DoctoRelacionado>();
                                DoctosRelacionados = new List<CLS_DoctoRelacionadoSATInfo>();
                                foreach (XmlNode nodeDocto in nodePago.ChildNodes)
                                {
                                    // Only direct children are read, and they are accepted with
                                    // the payment prefix or without any prefix.
                                    if (nodeDocto.Name == compNom + "DoctoRelacionado" || nodeDocto.Name == "DoctoRelacionado")
                                    {
                                        CLS_DoctoRelacionadoSATInfo doctoInfo = new CLS_DoctoRelacionadoSATInfo();
                                        foreach (XmlAttribute doctoRel in nodeDocto.Attributes)
                                        {
                                            var name = doctoRel.Name.ToLower();
                                            switch (name)
                                            {
                                                case "iddocumento":
                                                    // Document ids are trimmed of surrounding
                                                    // whitespace; the other document attributes are
                                                    // stored as raw text.
                                                    doctoInfo.IdDocumento = Convert.ToString(doctoRel.Value).Trim();
                                                    break;
                                                case "serie":
                                                    doctoInfo.Serie = doctoRel.Value;
                                                    break;
                                                case "folio":
                                                    doctoInfo.Folio = doctoRel.Value;
                                                    break;
                                                case "monedadr":
                                                    doctoInfo.MonedaDR = doctoRel.Value;
                                                    break;
                                                case "tipocambiodr":
                                                    doctoInfo.TipoCambioDR = doctoRel.Value;
                                                    break;
                                                case "metododepagodr":
                                                    doctoInfo.MetodoDePagoDR = doctoRel.Value;
                                                    break;
                                                case "numparcialidad":
                                                    doctoInfo.NumParcialidad = doctoRel.Value;
                                                    break;
                                                case "impsaldoant":
                                                    doctoInfo.ImpSaldoAnt = doctoRel.Value;
                                                    break;
                                                case "imppagado":
                                                    doctoInfo.ImpPagado = doctoRel.Value;
                                                    break;
                                                case "impsaldoinsoluto":
                                                    doctoInfo.ImpSaldoInsoluto = doctoRel.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }
                                        pagoInfo.Documentos.Add(doctoInfo);
                                        DoctosRelacionados.Add(doctoInfo);
                                    }
                                }

                                // Tax summaries are collected the same way: per payment in
                                // pagoInfo.Impuestos, with the static ImpuestosPago reset for each
                                // payment.
                                pagoInfo.Impuestos = new List<MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Impuestos>();
                                ImpuestosPago = new List<CLS_ImpuestosSATInfo>();
                                foreach (XmlNode nodeImpuestos in nodePago.ChildNodes)
                                {
                                    // Unlike documents, tax nodes are matched only with the
                                    // payment prefix, so an unprefixed ImpuestosP inside a
                                    // prefixed complement is skipped.
                                    if (nodeImpuestos.Name == compNom + "ImpuestosP")
                                    {
                                        CLS_ImpuestosSATInfo impuestoInfo = new CLS_ImpuestosSATInfo();
                                        foreach (XmlAttribute impuestoTotal in nodeImpuestos.Attributes)
                                        {
                                            var name = impuestoTotal.Name.ToLower();
                                            switch (name)
                                            {
                                                case "totalimpuestosretenidos":
                                                    impuestoInfo.TotalImpuestosRetenidos = impuestoTotal.Value;
                                                    break;
                                                case "totalimpuestostrasladados":
                                                    impuestoInfo.TotalImpuestosTrasladados = impuestoTotal.Value;
                                                    break;
                                                default:
                                                    break;
                                            }
                                        }

                                        // The retention list is created only when the tax node has
                                        // children; otherwise impuestoInfo.Retenciones keeps its
                                        // default.
                                        if (nodeImpuestos.HasChildNodes)
                                        {
                                            impuestoInfo.Retenciones = new List<MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Retencion>();
                                            foreach (XmlNode nodeRetenciones in nodeImpuestos.ChildNodes)
                                            {
                                                if (nodeRetenciones.Name == compNom + "RetencionesP")
                                                {
                                                    CLS_RetencionSATInfo retencionInfo = new CLS_RetencionSATInfo();
                                                    foreach (XmlAttribute retencionDatos in nodeRetenciones.Attributes)
                                                    {
                                                        var name = retencionDatos.Name.ToLower();
                                                        switch (name)
                                                        {
                                                            // Tax codes 003, 002 and 001 map to the IEPS, IVA
                                                            // and ISR name constants. Any other code leaves
                                                            // Impuesto unset.
                                                            case "impuesto":
                                                                var nombreImp = retencionDatos.Value.ToString();
                                                                switch (nombreImp)
                                                                {
                                                                    case "003":
                                                                        retencionInfo.Impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IEPSName;
                                                                        break;
                                                                    case "002":
                                                                        retencionInfo.Impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IVAName;
                                                                        break;
                                                                    case "001":
                                                                        retencionInfo.Impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.ISRName;
                                                                        break;
                                                                    default:
                                                                        break;
                                                                }
                                                                break;
                                                            case "importe":
                                                                retencionInfo.Importe = retencionDatos.Value;
                                                                break;
                                                            default:
                                                                break;
                                                        }
                                                    }
                                                    impuestoInfo.Retenciones.Add(retencionInfo);
                                                }
                                            }
                                        }

                                        // Transfers are read in a second pass over the same
                                        // children, again only for nodes with the payment prefix,
                                        // and they also keep factor type and rate as text.
                                        if (nodeImpuestos.HasChildNodes)
                                        {
                                            impuestoInfo.Traslados = new List<MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Traslado>();
                                            foreach (XmlNode nodeTraslados in nodeImpuestos.ChildNodes)
                                            {
                                                if (nodeTraslados.Name == compNom + "TrasladosP")
                                                {
                                                    CLS_TrasladoSATInfo trasladoInfo = new CLS_TrasladoSATInfo();
                                                    foreach (XmlAttribute trasladoDatos in nodeTraslados.Attributes)
                                                    {
                                                        var name = trasladoDatos.Name.ToLower();
                                                        switch (name)
                                                        {
                                                            case "impuesto":
                                                                var nombreImp = trasladoDatos.Value.ToString();
                                                                switch (nombreImp)
                                                                {
                                                                    case "003":
                                                                        trasladoInfo.Impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IEPSName;
                                                                        break;
                                                                    case "002":
                                                                        trasladoInfo.Impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.IVAName;
                                                                        break;
                                                                    case "001":
                                                                        trasladoInfo.Impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.ISRName;
                                                                        break;
                                                                    default:
                                                                        break;
                                                                }
                                                                break;
                                                            case "importe":
                                                                trasladoInfo.Importe = trasladoDatos.Value;
                                                                break;
                                                            case "tipofactor":
                                                                trasladoInfo.TipoFactor = trasladoDatos.Value;
                                                                break;
                                                            case "tasaocuota":
                                                                trasladoInfo.TasaOCuota = trasladoDatos.Value;
                                                                break;
                                                            default:
                                                                break;
                                                        }
                                                    }
                                                    impuestoInfo.Traslados.Add(trasladoInfo);
                                                }
                                            }
                                        }
                                        // Each tax node is added both to its payment and to the
                                        // static list.
                                        pagoInfo.Impuestos.Add(impuestoInfo);
                                        ImpuestosPago.Add(impuestoInfo);
                                    }
                                }
                                // The payment is added only after its documents and taxes are
                                // read, so every entry in Pagos is complete when it appears.
                                Pagos.Add(pagoInfo);
                            }

                        }
                    }
                }

                /*Obtener la informacion de Comercio Exterior*/
                ComercioExteriorList = new List<CLS_ComercioExteriorSATInfo>();
                // A second pass over the complements, after ComercioExteriorList has been reset
                // for this invoice.
                if (comprobante.Complemento.Any != null && comprobante.Complemento.Any.Count > 0)
                {
                    foreach (XmlElement element in comprobante.Complemento.Any)
                    {
                        // Only an element named exactly cartaporte10:CartaPorte is read here. It
                        // fills the foreign-trade structure with the same fields and rules as the
                        // 3.2 complement, using literal lower-case attribute names.
                        if (element.Name == "cartaporte10:CartaPorte")
                        {
                            ComercioExteriorMercancia = new List<CLS_MercanciaSATInfo>();
                            ComercioExterior = new CLS_ComercioExteriorSATInfo();
                            string name;

                            // Attribute names are lower-cased and compared with literals. The
                            // numeric fields throw on bad text and abort the parse through the
                            // catch block.
                            foreach (XmlAttribute atributo in element.Attributes)
                            {
                                name = atributo.Name.ToLower();
                                switch (name)
                                {
                                    case "certificadoorigen":
                                        ComercioExterior.CertificadoOrigen = Convert.ToInt32(atributo.Value);
                                        break;
                                    case "clavedepedimento":
                                        ComercioExterior.ClaveDePedimento = atributo.Value;
                                        break;
                                    case "incoterm":
                                        ComercioExterior.Incoterm = atributo.Value;
                                        break;
                                    case "motivotraslado":
                                        ComercioExterior.MotivoTraslado = atributo.Value;
                                        break;
                                    case "numcertificadoorigen":
                                        ComercioExterior.NumCertificadoOrigen = atributo.Value;
                                        break;
                                    case "numeroexportadorconfiable":
                                        ComercioExterior.NumeroExportadorConfiable = atributo.Value;
                                        break;
                                    case "subdivision":
                                        ComercioExterior.Subdivision = Convert.ToInt32(atributo.Value);
                                        break;
                                    case "tipocambiousd":
                                        ComercioExterior.TipoCambioUSD = Convert.ToDecimal(atributo.Value);
                                        break;
                                    case "tipooperacion":
                                        ComercioExterior.TipoOperacion = atributo.Value;
                                        break;
                                    case "totalusd":
                                        ComercioExterior.TotalUSD = Convert.ToDecimal(atributo.Value);
                                        break;
                                    case "version":
                                        ComercioExterior.Version = atributo.Value;
                                        break;
                                    case "observaciones":
                                        ComercioExterior.Observaciones = atributo.Value;
                                        break;
                                }
                            }

                            // Descendants are found by prefixed tag name, so nodes without the
                            // cartaporte10 prefix are not read.
                            foreach (XmlNode domicilio in element.GetElementsByTagName("cartaporte10:Emisor"))
                            {
                                var emisor = new CLS_EmisorSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();

                                    if (name == "curp")
                                    {
                                        emisor.Curp = datos.Value;
                                    }
                                }
                                // As in the 3.2 reader, the emisor is attached only from inside a
                                // cartaporte10:Domicilio attribute loop, and the last one attached
                                // is kept.
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == "cartaporte10:Domicilio")
                                    {
                                        foreach (XmlAttribute datoDom in domicilio2.Attributes)
                                        {

                                            name = datoDom.Name.ToLower();
                                            switch (name)
                                            {
                                                case "calle":
                                                    emisor.Domicilio.Calle = datoDom.Value;
                                                    break;
                                                case "numeroexterior":
                                                    emisor.Domicilio.NumeroExterior = datoDom.Value;
                                                    break;
                                                case "numerointerior":
                                                    emisor.Domicilio.NumeroInterior = datoDom.Value;
                                                    break;
                                                case "colonia":
                                                    emisor.Domicilio.Colonia = datoDom.Value;
                                                    break;
                                                case "localidad":
                                                    emisor.Domicilio.Localidad = datoDom.Value;
                                                    break;
                                                case "referencia":
                                                    emisor.Domicilio.Referencia = datoDom.Value;
                                                    break;
                                                case "municipio":
                                                    emisor.Domicilio.Municipio = datoDom.Value;
                                                    break;
                                                case "estado":
                                                    emisor.Domicilio.Estado = datoDom.Value;
                                                    break;
                                                case "pais":
                                                    emisor.Domicilio.Pais = datoDom.Value;
                                                    break;
                                                case "codigopostal":
                                                    emisor.Domicilio.CodigoPostal = datoDom.Value;
                                                    break;
                                            }
                                            if (emisor != null)
                                            {
                                                ComercioExterior.Emisor = emisor;
                                            }
                                        }
                                    }
                                }
                            }

                            // Owner nodes are read for NumRegIdTrib and ResidenciaFiscal.
                            foreach (XmlNode domicilio in element.GetElementsByTagName("cartaporte10:Propietario"))
                            {
                                var propietario = new CLS_PropietarioSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();

                                    if (name == "numregidtrib")
                                    {
                                        propietario.NumRegIdTrib = datos.Value;
                                    }
                                    else if (name == "residenciafiscal")
                                    {
                                        propietario.ResidenciaFiscal = datos.Value;
                                    }
                                }
                            }

                            // Receptor nodes keep CURP and NumRegIdTrib. They are attached through
                            // their cartaporte10:Domicilio child, like the emisor.
                            foreach (XmlNode domicilio in element.GetElementsByTagName("cartaporte10:Receptor"))
                            {
                                var receptor = new CLS_ReceptorSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();

                                    if (name == "curp")
                                    {
                                        receptor.Curp = datos.Value;
                                    }
                                    else if (name == "numregidtrib")
                                    {
                                        receptor.NumRegIdTrib = datos.Value;
                                    }
                                }
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == "cartaporte10:Domicilio")
                                    {
                                        foreach (XmlAttribute datoDom in domicilio2.Attributes)
                                        {

                                            name = datoDom.Name.ToLower();
                                            switch (name)
                                            {
                                                case "calle":
                                                    receptor.Domicilio.Calle = datoDom.Value;
                                                    break;
                                                case "numeroexterior":
                                                    receptor.Domicilio.NumeroExterior = datoDom.Value;
                                                    break;
                                                case "numerointerior":
                                                    receptor.Domicilio.NumeroInterior = datoDom.Value;
                                                    break;
                                                case "colonia":
                                                    receptor.Domicilio.Colonia = datoDom.Value;
                                                    break;
                                                case "localidad":
                                                    receptor.Domicilio.Localidad = datoDom.Value;
                                                    break;
                                                case "referencia":
                                                    receptor.Domicilio.Referencia = datoDom.Value;
                                                    break;
                                                case "municipio":
                                                    receptor.Domicilio.Municipio = datoDom.Value;
                                                    break;
                                                case "estado":
                                                    receptor.Domicilio.Estado = datoDom.Value;
                                                    break;
                                                case "pais":
                                                    receptor.Domicilio.Pais = datoDom.Value;
                                                    break;
                                                case "codigopostal":
                                                    receptor.Domicilio.CodigoPostal = datoDom.Value;
                                                    break;
                                            }
                                            if (receptor != null)
                                            {
                                                ComercioExterior.Receptor = receptor;
                                            }
                                        }
                                    }
                                }
                            }

                            // Recipient nodes keep CURP, NumRegIdTrib, RFC and name, with the same
                            // attachment rule.
                            foreach (XmlNode domicilio in element.GetElementsByTagName("cartaporte10:Destinatario"))
                            {
                                var destinatario = new CLS_DestinatarioSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();
                                    if (name == "curp")
                                    {
                                        destinatario.Curp = datos.Value;
                                    }
                                    else if (name == "numregidtrib")
                                    {
                                        destinatario.NumRegIdTrib = datos.Value;
                                    }
                                    else if (name == "rfc")
                                    {
                                        destinatario.Rfc = datos.Value;
                                    }
                                    else if (name == "nombre")
                                    {
                                        destinatario.Nombre = datos.Value;
                                    }
                                }
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == "cartaporte10:Domicilio")
                                    {
                                        foreach (XmlAttribute datoDom in domicilio2.Attributes)
                                        {

                                            name = datoDom.Name.ToLower();
                                            switch (name)
                                            {
                                                case "calle":
                                                    destinatario.Domicilio.Calle = datoDom.Value;
                                                    break;
                                                case "numeroexterior":
                                                    destinatario.Domicilio.NumeroExterior = datoDom.Value;
                                                    break;
                                                case "numerointerior":
                                                    destinatario.Domicilio.NumeroInterior = datoDom.Value;
                                                    break;
                                                case "colonia":
                                                    destinatario.Domicilio.Colonia = datoDom.Value;
                                                    break;
                                                case "localidad":
                                                    destinatario.Domicilio.Localidad = datoDom.Value;
                                                    break;
                                                case "referencia":
                                                    destinatario.Domicilio.Referencia = datoDom.Value;
                                                    break;
                                                case "municipio":
                                                    destinatario.Domicilio.Municipio = datoDom.Value;
                                                    break;
                                                case "estado":
                                                    destinatario.Domicilio.Estado = datoDom.Value;
                                                    break;
                                                case "pais":
                                                    destinatario.Domicilio.Pais = datoDom.Value;
                                                    break;
                                                case "codigopostal":
                                                    destinatario.Domicilio.CodigoPostal = datoDom.Value;
                                                    break;
                                            }
                                            if (destinatario != null)
                                            {
                                                ComercioExterior.Destinatario = destinatario;
                                            }
                                        }
                                    }
                                }
                            }

                            // Each goods node is added to ComercioExterior.Mercancias, with one
                            // description per cartaporte10:DescripcionesEspecificas child.
                            foreach (XmlNode domicilio in element.GetElementsByTagName("cartaporte10:Mercancia"))
                            {
                                var mercancia = new CLS_MercanciaSATInfo();
                                foreach (XmlAttribute datos in domicilio.Attributes)
                                {
                                    name = datos.Name.ToLower();
                                    if (name == "noidentificacion")
                                    {
                                        mercancia.NoIdentificacion = datos.Value;
                                    }
                                    else if (name == "fraccionarancelaria")
                                    {
                                        mercancia.FraccionArancelaria = datos.Value;
                                    }
                                    else if (name == "cantidadaduana")
                                    {
                                        mercancia.CantidadAduana = Convert.ToDecimal(datos.Value);
                                    }
                                    else if (name == "unidadaduana")
                                    {
                                        mercancia.UnidadAduana = datos.Value;
                                    }
                                    else if (name == "valorunitarioaduana")
                                    {
                                        mercancia.ValorUnitarioAduana = Convert.ToDecimal(datos.Value);
                                    }
                                    else if (name == "valordolares")
                                    {
                                        mercancia.ValorDolares = Convert.ToDecimal(datos.Value);
                                    }
                                }
                                foreach (XmlNode domicilio2 in domicilio.ChildNodes)
                                {
                                    if (domicilio2.Name == "cartaporte10:DescripcionesEspecificas")
                                    {
                                        var desc = new CLS_DescipcionEspecificaSATInfo();
                                        foreach (XmlAttribute aux in domicilio2.Attributes)
                                        {
                                            name = aux.Name.ToLower();
                                            if (name == "marca")
                                            {
                                                desc.Marca = aux.Value;
                                            }
                                            else if (name == "modelo")
                                            {
                                                desc.Modelo = aux.Value;
                                            }
                                            else if (name == "submodelo")
                                            {
                                                desc.SubModelo = aux.Value;
                                            }
                                            else if (name == "numeroserie")
                                            {
                                                desc.NumeroSerie = aux.Value;
                                            }
                                        }
                                        mercancia.DescripcionesEspecificas.Add(desc);
                                    }
                                }
                                ComercioExterior.Mercancias.Add(mercancia);
                            }
                            // Each CartaPorte element adds one entry to ComercioExteriorList.
                            if (ComercioExterior != null)
                            {
                                ComercioExteriorList.Add(ComercioExterior);
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Same failure handling as the 3.2 path: message and time are recorded, and a
                // plain Exception with the message is rethrown.
                BitacoraInfo.Message = ex.Message;
                BitacoraInfo.FechaDeEvento = DateTime.Now;
                BitacoraInfo.FechaImportacion = DateTime.Now;
                throw new Exception(ex.Message);
            }
            finally
            {
                // Same log filling as in GetXMLInfo; the catch block's timestamps are overwritten
                // with today's date.
                BitacoraInfo.FileName = string.Format(Resources.Language.CFDXMLFILENAME, gMaestraInfo.uuid);
                BitacoraInfo.FechaImportacion = DateTime.Now.Date;
                BitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? Resources.Language.MESSAGE_NO_INFORMATION : gMaestraInfo.XML;
                BitacoraInfo.FullFileName = String.Format(Resources.Language.CFDXMLFILENAME, gMaestraInfo.uuid);
                BitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? Resources.Language.ORIGEN_INTERNO : gMaestraInfo.Origen;
                BitacoraInfo.FechaDeEvento = DateTime.Now.Date;
                BitacoraInfo.Usuario = IsWebImporting ? Resources.Language.ORIGEN_INTERNO : EVRERA.GLOBAL.gUsuario.Login;
                BitacoraInfo.Evento = IsWebImporting ? BitacoraInfo.TXT_CFDIMPORTADO_WEB : BitacoraInfo.TXT_CFDIMPORTADO;
            }

            return gMaestraInfo;
        }

        /// <summary>
        /// Appends local withholdings from implocal complements to the static ImpuestosRetenidos.
        /// GetXMLInfo3_3, or another setter of that list, must run first; with the list still null
        /// the first Add throws and is wrapped.
        /// </summary>
        public void SetRetencionesLocales33(Comprobante Comprobante)
        {
            try
            {
                // A null complement list makes this loop throw, and the error is reported through
                // the wrapping catch.
                foreach (XmlElement element in Comprobante.Complemento.Any)
                {
                    // Only the first RetencionesLocales element of each ImpuestosLocales
                    // complement is read; further ones are ignored.
                    if (element.Name == "implocal:ImpuestosLocales" && element.GetElementsByTagName("implocal:RetencionesLocales").Count > 0)
                    {
                        // The element's OuterXml is read into a throwaway DataSet, whose first
                        // table supplies the rows with ImpLocRetenido and Importe columns.
                        XmlTextReader xmlreader = new XmlTextReader(element.GetElementsByTagName("implocal:RetencionesLocales").Item(0).OuterXml, XmlNodeType.Element, null);
                        DataSet ds = new DataSet();
                        ds.ReadXml(xmlreader);
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            var name = dr["ImpLocRetenido"].ToString();
                            // The comparison with ISN is case-sensitive. ISN is stored under the
                            // ISN catalog constant, while isn falls through and is stored as the
                            // upper-cased text ISN.
                            if (name == "ISN")
                            {
                                CLS_ImpuestosRetencionesInfo retencionLocalInfo = new CLS_ImpuestosRetencionesInfo();
                                retencionLocalInfo.Id = 0;
                                retencionLocalInfo.IdComprobante = 0;
                                retencionLocalInfo.impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosRetencionLocales.ISN;
                                // Importe goes through Convert.ToSingle, so a missing or
                                // non-numeric value throws and ends the method through the catch.
                                retencionLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                ImpuestosRetenidos.Add(retencionLocalInfo);
                            }
                            else
                            {
                                CLS_ImpuestosRetencionesInfo retencionLocalInfo = new CLS_ImpuestosRetencionesInfo();
                                retencionLocalInfo.Id = 0;
                                retencionLocalInfo.IdComprobante = 0;
                                retencionLocalInfo.impuesto = dr["ImpLocRetenido"].ToString().ToUpper();
                                retencionLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                ImpuestosRetenidos.Add(retencionLocalInfo);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The message embeds the original exception's full text, including its stack
                // trace.
                throw new Exception(string.Format("Error setRetencionesLocales.{0}", ex));
            }
        }

        /// <summary>
        /// Appends local transfers, with rate 0, from every TrasladosLocales node of each
        /// ImpuestosLocales complement to the static ImpuestosTrasladados. It writes one log entry
        /// per row before storing that row, so GetXMLInfo3_3 must already have created the list.
        /// </summary>
        public void SetTrasladosLocales33(Comprobante Comprobante)
        {
            try
            {
                foreach (XmlElement element in Comprobante.Complemento.Any)
                {
                    if (element.Name == "implocal:ImpuestosLocales")
                    {
                        if (element.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                        {
                            // Unlike the 3.2 reader and the withholding reader, this loop reads
                            // every TrasladosLocales node. The node list is fetched again on each
                            // iteration and accessed by index.
                            for (int i = 0; i < element.GetElementsByTagName("implocal:TrasladosLocales").Count; i++)
                            {
                                XmlTextReader xmlreader = new XmlTextReader(element.GetElementsByTagName("implocal:TrasladosLocales").Item(i).OuterXml, XmlNodeType.Element, null);
                                DataSet ds = new DataSet();
                                ds.ReadXml(xmlreader);
                                // Each row of the node's first inferred table becomes one transfer
                                // entry.
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {
                                    // Replaces the instance BitacoraInfo field with a new entry
                                    // that holds the upper-cased tax name and the global user's
                                    // login, whatever IsWebImporting says. A Save failure stops
                                    // the remaining rows and is wrapped like any other error.
                                    BitacoraInfo = new MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                                    BitacoraInfo.Message = dr["ImpLocTrasladado"].ToString().ToUpper();
                                    BitacoraInfo.FechaImportacion = DateTime.Now;
                                    BitacoraInfo.FechaDeEvento = DateTime.Now;
                                    BitacoraInfo.Usuario = EVRERA.GLOBAL.gUsuario.Login;
                                    bitacoraBAL.Save(BitacoraInfo);

                                    // The name is upper-cased before matching, so neto and Neto
                                    // both take the NETO case.
                                    var name = dr["ImpLocTrasladado"].ToString().ToUpper();
                                    switch (name)
                                    {
                                        case "NETO":
                                            CLS_ImpuestosTrasladosInfo trasladoLocalInfo = new CLS_ImpuestosTrasladosInfo();
                                            trasladoLocalInfo.Id = 0;
                                            trasladoLocalInfo.IdComprobante = 0;
                                            trasladoLocalInfo.impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTrasladoLocales.NETO;
                                            trasladoLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                            trasladoLocalInfo.tasa = 0;
                                            ImpuestosTrasladados.Add(trasladoLocalInfo);
                                            break;
                                        // PROASEG rows are stored under the same NETO catalog
                                        // constant as NETO rows. For example, rows NETO 10 and
                                        // proaseg 5 produce two entries with the same tax name.
                                        case "PROASEG":
                                            CLS_ImpuestosTrasladosInfo proasegLocalInfo = new CLS_ImpuestosTrasladosInfo();
                                            proasegLocalInfo.Id = 0;
                                            proasegLocalInfo.IdComprobante = 0;
                                            proasegLocalInfo.impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTrasladoLocales.NETO;
                                            proasegLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                            proasegLocalInfo.tasa = 0;
                                            ImpuestosTrasladados.Add(proasegLocalInfo);
                                            break;
                                        // Any other tax keeps its upper-cased text as its name.
                                        default:
                                            CLS_ImpuestosTrasladosInfo otrosTrasladosLocalInfo = new CLS_ImpuestosTrasladosInfo();
                                            otrosTrasladosLocalInfo.Id = 0;
                                            otrosTrasladosLocalInfo.IdComprobante = 0;
                                            otrosTrasladosLocalInfo.impuesto = dr["ImpLocTrasladado"].ToString().ToUpper();
                                            otrosTrasladosLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                            otrosTrasladosLocalInfo.tasa = 0;
                                            ImpuestosTrasladados.Add(otrosTrasladosLocalInfo);
                                            break;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error setTrasladosLocales.{0}", ex));
            }
        }

        /// <summary>
        /// 3.2 version of the transfer reader. It reads only the first TrasladosLocales node of
        /// each ImpuestosLocales complement, logs nothing, and leaves tasa at whatever the new row
        /// object holds.
        /// </summary>
        public void SetTrasladosLocales32(MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante Comprobante)
        {
            try
            {
                foreach (XmlElement element in Comprobante.Complemento.Any)
                {
                    if (element.Name == "implocal:ImpuestosLocales" && element.GetElementsByTagName("implocal:TrasladosLocales").Count > 0)
                    {
                        XmlTextReader xmlreader = new XmlTextReader(element.GetElementsByTagName("implocal:TrasladosLocales").Item(0).OuterXml, XmlNodeType.Element, null);
                        DataSet ds = new DataSet();
                        ds.ReadXml(xmlreader);
                        // Same name matching as SetTrasladosLocales33: names are upper-cased, and
                        // NETO and PROASEG are both stored under the NETO constant.
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            var name = dr["ImpLocTrasladado"].ToString().ToUpper();
                            switch (name)
                            {
                                case "NETO":
                                    CLS_ImpuestosTrasladosInfo trasladoLocalInfo = new CLS_ImpuestosTrasladosInfo();
                                    trasladoLocalInfo.Id = 0;
                                    trasladoLocalInfo.IdComprobante = 0;
                                    trasladoLocalInfo.impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTrasladoLocales.NETO;
                                    trasladoLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                    ImpuestosTrasladados.Add(trasladoLocalInfo);
                                    break;
                                case "PROASEG":
                                    CLS_ImpuestosTrasladosInfo proasegLocalInfo = new CLS_ImpuestosTrasladosInfo();
                                    proasegLocalInfo.Id = 0;
                                    proasegLocalInfo.IdComprobante = 0;
                                    proasegLocalInfo.impuesto = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTrasladoLocales.NETO;
                                    proasegLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                    ImpuestosTrasladados.Add(proasegLocalInfo);
                                    break;
                                default:
                                    CLS_ImpuestosTrasladosInfo otrosTrasladosLocalInfo = new CLS_ImpuestosTrasladosInfo();
                                    otrosTrasladosLocalInfo.Id = 0;
                                    otrosTrasladosLocalInfo.IdComprobante = 0;
                                    otrosTrasladosLocalInfo.impuesto = dr["ImpLocTrasladado"].ToString().ToUpper();
                                    otrosTrasladosLocalInfo.importe = Convert.ToSingle(dr["Importe"]);
                                    ImpuestosTrasladados.Add(otrosTrasladosLocalInfo);
                                    break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Error setTrasladosLocales.{0}", ex));
            }
        }

        /// <summary>
        /// Valida el comprobante y carga su contenido en el DataSet actual
        /// </summary>
        /// <param name="FullFileName">Nombre completo del comprobante</param>
        public bool IsValid(string FullFileName, string TipoString)
        {
            // Returns false only for the USTR_MODULO_OBJETO type; every other path returns true or
            // throws. For the XML type, FullFileName is used as XML text, since it ends up in a
            // StringReader.
            try
            {
                MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_ComprobanteInfo Comprobante = new Zalrevik.Core.EntityObjects.CLS_ComprobanteInfo();
                if (TipoString == Resources.Language.USTR_MODULO_OBJETO)
                {
                    return false;
                }
                else if (TipoString == Resources.Language.FILE_EXTENSIONXML)
                {
                    // Two resource-defined substitutions are applied to the text in order before
                    // it is stored as CFDXML.
                    Comprobante.CFDXML = FullFileName.Replace(Resources.Language.PATH_SITUACION_1, Resources.Language.PATH_SITUACION_2).Replace(Resources.Language.PATH_SITUACION_3, Resources.Language.PATH_SITUACION_4);
                }

                // With any other type, CFDXML is not assigned here. When it is null or blank,
                // parsing is skipped, ActualDataSet keeps its earlier content, and true is still
                // returned.
                if (Comprobante.CFDXML != null && Comprobante.CFDXML.Trim() != string.Empty)
                {
                    //Se remueve el nodo adenda en caso de que exita
                    CLS_AddendaBAL addendaBal = new CLS_AddendaBAL();
                    // Both removals run before parsing, so ActualDataSet is built from the text
                    // they leave. RemoveComplementosNode takes the holder by ref and may replace
                    // it.
                    addendaBal.RemoveAddendaNode(Comprobante);

                    RemoveComplementosNode(ref Comprobante);

                    System.IO.StringReader sr = new System.IO.StringReader(Comprobante.CFDXML);
                    // ActualDataSet is replaced only here. GetXMLInfo and GetXMLInfo3_3 read stamp
                    // and issue data from it, so this must run on the same invoice first.
                    ActualDataSet = new DataSet();
                    ActualDataSet.ReadXml(sr);

                    // Rejects XML that has neither the 3.3 comprobante table named in the Zalrevik
                    // resources nor a plain Comprobante table.
                    if (!ActualDataSet.Tables.Contains(MINETRA.Satelites.Zalrevik.Core.Resources.Language.LAYOUT_CFDI33_COMPROBANTE)
                        && !ActualDataSet.Tables.Contains("Comprobante"))
                    {
                        throw new Exception(MINETRA.Satelites.Zalrevik.Core.Resources.Language.MSG_CFD_XSD_NOTSUPPORTED);
                    }

                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL CompaniaBAL
                        = new MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                        {
                            ConnectionString = ConnectionString
                        };
                    // Company data is reloaded with the current connection string for every
                    // accepted invoice.
                    FacturakInfo = CompaniaBAL.GetCompaniaInfo();
                }
            }
            catch (Exception ex)
            {
                // All failures, including the unsupported-layout one, reach the caller as a plain
                // Exception carrying only the message.
                throw new Exception(ex.Message);
            }
            // Reached on success, and also when parsing was skipped because the text was blank.
            return true;
        }

        /// <summary>
        /// Builds a detailed invoice record, with one detail row per concept and its transfer and
        /// withholding taxes. It works from the XML text passed in FullFileName plus an already
        /// deserialized 3.3 Comprobante, using its own DataSet, and does not touch ActualDataSet or
        /// the static lists.
        /// </summary>
        public static MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo CreategComprobanteObject3_3(MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo gComprobanteInfo, Comprobante Comprobante, string FullFileName, string TipoString)
        {
            try
            {
                Zalrevik.Core.EntityObjects.CLS_ComprobanteInfo comprobanteInfo = new Zalrevik.Core.EntityObjects.CLS_ComprobanteInfo();
                // Both accepted types apply the same two substitutions; any other type leaves
                // CFDXML unassigned.
                if (TipoString == Resources.Language.USTR_MODULO_OBJETO)
                {
                    comprobanteInfo.CFDXML = FullFileName.Replace(Resources.Language.PATH_SITUACION_1, Resources.Language.PATH_SITUACION_2).Replace(Resources.Language.PATH_SITUACION_3, Resources.Language.PATH_SITUACION_4);
                }
                else if (TipoString == Resources.Language.FILE_EXTENSIONXML)
                {
                    comprobanteInfo.CFDXML = FullFileName.Replace(Resources.Language.PATH_SITUACION_1, Resources.Language.PATH_SITUACION_2).Replace(Resources.Language.PATH_SITUACION_3, Resources.Language.PATH_SITUACION_4);
                }
                //Se remueve el nodo adenda en caso de que exita
                CLS_AddendaBAL addendaBal = new CLS_AddendaBAL();
                addendaBal.RemoveAddendaNode(comprobanteInfo);

                // Being static, the method uses a fresh CLS_IoXMLBAL instance for the complement
                // removal.
                CLS_IoXMLBAL IoXMLBAL = new CLS_IoXMLBAL();
                IoXMLBAL.RemoveComplementosNode(ref comprobanteInfo);

                System.IO.StringReader sr = new System.IO.StringReader(comprobanteInfo.CFDXML);

                if (gComprobanteInfo == null) gComprobanteInfo = new CLS_gComprobanteInfo();
                var ds = new DataSet();

                // First parse attempt. Its reader is consumed even when parsing fails, which is
                // why the retry builds a new one.
                try
                {
                    ds = new DataSet();
                    ds.ReadXml(sr);
                }
                catch (Exception)
                {
                    // On a first failure, cont is set to 0, and a new reader and DataSet are
                    // created. Tables_CollectionChanging is subscribed to the table collection's
                    // CollectionChanging event before reading again. A second failure propagates
                    // to the caller.
                    cont = 0;
                    sr = new System.IO.StringReader(comprobanteInfo.CFDXML);
                    ds = new DataSet();
                    ds.Tables.CollectionChanging += new System.ComponentModel.CollectionChangeEventHandler(Tables_CollectionChanging);
                    ds.ReadXml(sr);
                }

                Comprobante.Serie = comprobanteInfo != null ? Comprobante.Serie : string.Empty;

                if (gComprobanteInfo == null) gComprobanteInfo = new CLS_gComprobanteInfo();
                // The record passed in is filled in place, so the caller's object and the returned
                // one are the same.
                var comProb = gComprobanteInfo;
                comProb.CondicionesDePago = Comprobante.CondicionesDePago;
                comProb.Descuento = Convert.ToDouble(Comprobante.Descuento);
                comProb.EmisorRazonSocial = Comprobante.Emisor.Nombre;
                comProb.EmisorRFC = Comprobante.Emisor.Rfc;
                comProb.InvoiceDate = Comprobante.Fecha;
                // FechaTimbrado is parsed by Convert.ToDateTime in the current culture, without
                // the UTC conversion done by GetXMLInfo3_3. A missing TFD table makes this lookup
                // throw.
                comProb.FechaTimbrado = comProb.FechaTimbrado = Convert.ToDateTime(ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_FTIMBRADO].ToString());
                comProb.Folio = Comprobante.Folio;
                comProb.FormaDePago = Comprobante.FormaPago;
                comProb.IdgMaestra = 0;
                // Iva is reset and summed only when transfers exist; otherwise it keeps the value
                // already on the record.
                if (Comprobante.Impuestos.Traslados.Count > 0)
                {
                    comProb.Iva = 0;
                    foreach (var impuestoTras in Comprobante.Impuestos.Traslados)
                    {
                        if (impuestoTras.Impuesto.ToString() == EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.ComprobanteImpuestosTraslado.Iva)
                        {
                            comProb.Iva += Convert.ToDouble(impuestoTras.Importe);
                        }
                    }
                }
                // Certificate number, seals and UUID all come from the first row of the TFD table
                // in this method's own DataSet.
                comProb.NoCertificadoSAT = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_NO_CERTIFICADO_SAT].ToString();
                comProb.Confirmacion = Comprobante.Confirmacion;
                comProb.CfdiRelacionadoTipoRelacion = Comprobante.CfdiRelacionados.TipoRelacion;
                int numeroProductos = Comprobante.CfdiRelacionados.CfdiRelacionado.Count;
                string uuids;
                // Related UUIDs are stripped of a uuid: prefix and joined with the
                // CFDI_RELACIONADO_SEPARATOR resource text. Three related invoices A, B and C give
                // A, separator, B, separator, C. With none, CfdiRelacionadoUUID is not assigned.
                if (numeroProductos > 0)
                {
                    uuids = string.Empty;
                    for (int j = 0; j <= numeroProductos - 1; j++)
                    {
                        uuids += Comprobante.CfdiRelacionados.CfdiRelacionado[j].UUID.Replace("uuid:", string.Empty) ?? string.Empty;
                        uuids += (j < numeroProductos - 1) ? Resources.Language.CFDI_RELACIONADO_SEPARATOR : string.Empty;
                    }
                    comProb.CfdiRelacionadoUUID = uuids;
                }
                comProb.ReceptorRazonSocial = Comprobante.Receptor.Nombre;
                comProb.ReceptorRFC = Comprobante.Receptor.Rfc;
                comProb.ReceptorResidenciafiscal = Comprobante.Receptor.ResidenciaFiscal;
                comProb.ReceptorNumregidtrib = Comprobante.Receptor.NumRegIdTrib;
                comProb.ReceptorUsoCFDI = Comprobante.Receptor.UsoCFDI;
                comProb.SelloCFD = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_SELLO_CFD].ToString();
                comProb.SelloSAT = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_SELLO_SAT].ToString();
                comProb.Serie = Comprobante.Serie;
                comProb.Subtotal = Convert.ToDouble(Comprobante.SubTotal);
                comProb.Total = Convert.ToDouble(Comprobante.Total);
                comProb.UUID = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_UUID].ToString();

                // Without a concepts table, Detalle is left as it was on the record.
                if (ds.Tables.Contains(Resources.Language.CFDI_CONCEPTO_CONCEPTOS))
                {
                    var Detalle = new List<CLS_gComprobanteDetalleInfo>();
                    foreach (DataRow row in ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Rows)
                    {
                        CLS_gComprobanteDetalleInfo comprobanteDetalle = new CLS_gComprobanteDetalleInfo();
                        // Each column is copied only when it exists. ClaveProdServ fills both
                        // NoIdentificacion and, further down, ClaveProdServ.
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("ClaveProdServ"))
                        {
                            comprobanteDetalle.NoIdentificacion = row["ClaveProdServ"].ToString();
                        }
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("Cantidad"))
                        {
                            comprobanteDetalle.Cantidad = Convert.ToDouble(row["Cantidad"].ToString());
                        }
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("Descripcion"))
                        {
                            comprobanteDetalle.Descripcion = row["Descripcion"].ToString();
                        }
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("Importe"))
                        {
                            comprobanteDetalle.Importe = Convert.ToDouble(row["Importe"].ToString());
                        }
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("Unidad"))
                        {
                            comprobanteDetalle.Unidad = row["Unidad"].ToString();
                        }
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("ValorUnitario"))
                        {
                            comprobanteDetalle.valorUnitario = Convert.ToDouble(row["ValorUnitario"].ToString());
                        }

                        //Version 3.3 
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("ClaveProdServ"))
                        {
                            comprobanteDetalle.ClaveProdServ = row["ClaveProdServ"].ToString();
                        }
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("ClaveUnidad"))
                        {
                            comprobanteDetalle.ClaveUnidad = row["ClaveUnidad"].ToString();
                        }
                        if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("Descuento"))
                        {
                            // Discount text that is empty, including a DBNull value in the row,
                            // becomes 0.
                            comprobanteDetalle.DescuentoC = row["Descuento"].ToString() == string.Empty ? 0m : Convert.ToDecimal(row["Descuento"].ToString());
                        }

                        // Taxes are gathered only when the concept tax table has rows, and only
                        // then is comprobanteDetalle.Impuesto assigned.
                        if (ds != null && ds.Tables.Contains(Resources.Language.CFDI_CONCEPTO_IMPUESTOS) && ds.Tables[Resources.Language.CFDI_CONCEPTO_IMPUESTOS].Rows.Count > 0)
                        {
                            DataTable tablaRow = ds.Tables[Resources.Language.CFDI_CONCEPTO_IMPUESTOS];
                            var impuestoInfo = new List<CLS_ImpuestoProducto_Info>();
                            //Traslados Row
                            if (tablaRow.Columns.Contains("ID"))
                            {
                                // Rows are linked by their ID and ParentID columns. First come the
                                // tax-group rows whose ParentID equals this concept's ID, then the
                                // transfer rows whose ParentID equals each group's ID.
                                DataRow[] rowsDetalleTrasladosR = tablaRow.Select(string.Format("ParentID='{0}'", row["ID"].ToString()));
                                if (rowsDetalleTrasladosR != null && rowsDetalleTrasladosR.Length > 0)
                                {
                                    foreach (var rowTrasladosR in rowsDetalleTrasladosR)
                                    {
                                        if (ds != null && ds.Tables.Contains(Resources.Language.CFDI_CONCEPTO_TRASLADOS) && ds.Tables[Resources.Language.CFDI_CONCEPTO_TRASLADOS].Rows.Count > 0)
                                        {
                                            DataRow[] rowsTraslados = ds.Tables[Resources.Language.CFDI_CONCEPTO_TRASLADOS].Select(string.Format("ParentID='{0}'", rowTrasladosR["ID"].ToString()));
                                            if (rowsTraslados != null && rowsTraslados.Length > 0)
                                            {
                                                foreach (var trasladoRow in rowsTraslados)
                                                {
                                                    DataRow[] rowsTrasladoAO = ds.Tables[Resources.Language.CFDI_CONCEPTOS].Select(string.Format("ID='{0}'", trasladoRow["ParentID"].ToString()));

                                                    if (trasladoRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO] != null)
                                                    {
                                                        // The Tras_ fields are overwritten by each transfer,
                                                        // so a concept with two transfers keeps the base,
                                                        // tax, factor, rate and amount of the second.
                                                        // Tras_Iva and Tras_IEPS are set separately by tax
                                                        // code.
                                                        comprobanteDetalle.Tras_Base = trasladoRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO].ToString() == string.Empty ? 0m : Convert.ToDecimal(trasladoRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO].ToString());
                                                    }
                                                    if (trasladoRow["Impuesto"] != null)
                                                    {
                                                        comprobanteDetalle.Tras_Impuesto = trasladoRow["Impuesto"].ToString();
                                                    }
                                                    if (trasladoRow["TipoFactor"] != null)
                                                    {
                                                        comprobanteDetalle.Tras_TipoFactor = trasladoRow["TipoFactor"].ToString();
                                                    }
                                                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_TRASLADOS].Columns.Contains(Resources.Language.COMPROBANTE_TASA) && trasladoRow[Resources.Language.COMPROBANTE_TASA] != null)
                                                    {
                                                        comprobanteDetalle.Tras_TasaoCuota = trasladoRow[Resources.Language.COMPROBANTE_TASA].ToString() == string.Empty ? 0m : Convert.ToDecimal(trasladoRow[Resources.Language.COMPROBANTE_TASA].ToString());
                                                    }
                                                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_TRASLADOS].Columns.Contains(Resources.Language.COM_IMPORTECONCEPTO) && trasladoRow["Importe"] != null)
                                                    {
                                                        comprobanteDetalle.Tras_Importe = trasladoRow[Resources.Language.COM_IMPORTECONCEPTO].ToString() == string.Empty ? 0m : Convert.ToDecimal(trasladoRow["Importe"].ToString());
                                                        if (trasladoRow["Impuesto"] != null)
                                                        {
                                                            var nombreImpuesto = trasladoRow["Impuesto"].ToString();
                                                            // A transfer counts as IVA when its code is 002 or
                                                            // equals the CFDi_IMPUESTOS_IVA text, and as IEPS
                                                            // for 003 or CFDi_IMPUESTOS_IEPS. For example, IVA
                                                            // 16.00 followed by IEPS 8.00 leaves Tras_Iva at
                                                            // 16.00 and Tras_IEPS at 8.00.
                                                            if (nombreImpuesto == "002" || nombreImpuesto == Resources.Language.CFDi_IMPUESTOS_IVA)
                                                            {
                                                                comprobanteDetalle.Tras_Iva = trasladoRow["Importe"] != null ? Convert.ToDecimal(trasladoRow["Importe"]) : 0;
                                                            }
                                                            else if (nombreImpuesto == "003" || nombreImpuesto == Resources.Language.CFDi_IMPUESTOS_IEPS)
                                                            {
                                                                comprobanteDetalle.Tras_IEPS = trasladoRow["Importe"] != null ? Convert.ToDecimal(trasladoRow["Importe"]) : 0;
                                                            }
                                                        }
                                                    }
                                                    var impuesto = new CLS_ImpuestoProducto_Info();
                                                    // Each transfer is also added as its own
                                                    // CLS_ImpuestoProducto_Info, with DBNull values
                                                    // turned into 0 or empty text.
                                                    impuesto.Base = trasladoRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO] == System.DBNull.Value ? Convert.ToDecimal(0) : Convert.ToDecimal(trasladoRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO].ToString());
                                                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_TRASLADOS].Columns.Contains(Resources.Language.COM_IMPORTECONCEPTO))
                                                    {
                                                        impuesto.Importe = trasladoRow[Resources.Language.COM_IMPORTECONCEPTO] == System.DBNull.Value ? Convert.ToDecimal(0) : Convert.ToDecimal(trasladoRow[Resources.Language.COM_IMPORTECONCEPTO].ToString());
                                                    }
                                                    if (trasladoRow["Impuesto"] != null)
                                                    {
                                                        impuesto.Impuesto = trasladoRow["Impuesto"] == System.DBNull.Value ? string.Empty : trasladoRow["Impuesto"].ToString();
                                                    }
                                                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_TRASLADOS].Columns.Contains(Resources.Language.COMPROBANTE_TASA))
                                                    {
                                                        impuesto.TasaOCuota = trasladoRow[Resources.Language.COMPROBANTE_TASA] == System.DBNull.Value ? Convert.ToDecimal(0) : Convert.ToDecimal(trasladoRow[Resources.Language.COMPROBANTE_TASA].ToString());
                                                    }
                                                    // Transfers carry the catalog traslado name as Tipo
                                                    // and withholdings carry the RETENCIONES_NAME text,
                                                    // so both kinds share one list and are told apart by
                                                    // Tipo.
                                                    impuesto.Tipo = EVRERA.ContabilidadElectronica.Core.Resources.ContabilidadElectronica._11.CatalogoSAT.Conceptos.ConceptosNameTraslado;
                                                    if (trasladoRow["TipoFactor"] != null)
                                                    {
                                                        impuesto.TipoFactor = trasladoRow["TipoFactor"] == System.DBNull.Value ? string.Empty : trasladoRow["TipoFactor"].ToString();
                                                    }
                                                    impuestoInfo.Add(impuesto);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            //Retenciones Row
                            if (ds != null && ds.Tables.Contains(Resources.Language.CFDI_CONCEPTO_RETENCIONES) && ds.Tables[Resources.Language.CFDI_CONCEPTO_RETENCIONES].Rows.Count > 0)
                            {
                                // Withholding groups are selected by ParentID equal to the concept
                                // row's ID. Then rows of the Retencion table are selected by
                                // ParentID equal to each group's ID.
                                DataRow[] rowsDetalleRetenciones = ds.Tables[Resources.Language.CFDI_CONCEPTO_RETENCIONES].Select(string.Format("ParentID='{0}'", row["ID"].ToString()));
                                if (rowsDetalleRetenciones != null && rowsDetalleRetenciones.Length > 0)
                                {
                                    foreach (var rowretR in rowsDetalleRetenciones)
                                    {
                                        if (ds != null && ds.Tables.Contains("Retencion") && ds.Tables["Retencion"].Rows.Count > 0)
                                        {
                                            DataRow[] rowsRetenciones = ds.Tables["Retencion"].Select(string.Format("ParentID='{0}'", rowretR["ID"].ToString()));
                                            if (rowsRetenciones != null && rowsRetenciones.Length > 0)
                                            {
                                                foreach (var retencionRow in rowsRetenciones)
                                                {
                                                    if (retencionRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO] != null)
                                                    {
                                                        // The Ret_ fields follow the same last-one-wins rule
                                                        // as the Tras_ fields.
                                                        comprobanteDetalle.Ret_Base = retencionRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO].ToString() == string.Empty ? 0m : Convert.ToDecimal(retencionRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO].ToString());
                                                    }
                                                    if (retencionRow["Impuesto"] != null)
                                                    {
                                                        comprobanteDetalle.Ret_Impuesto = retencionRow["Impuesto"].ToString();
                                                    }
                                                    if (retencionRow["TipoFactor"] != null)
                                                    {
                                                        comprobanteDetalle.Ret_TipoFactor = retencionRow["TipoFactor"].ToString();
                                                    }
                                                    if (ds.Tables["Retencion"].Columns.Contains(Resources.Language.COMPROBANTE_TASA) && retencionRow[Resources.Language.COMPROBANTE_TASA] != null)
                                                    {
                                                        comprobanteDetalle.Ret_TasaoCuota = retencionRow[Resources.Language.COMPROBANTE_TASA].ToString() == string.Empty ? 0m : Convert.ToDecimal(retencionRow[Resources.Language.COMPROBANTE_TASA].ToString());
                                                    }
                                                    if (ds.Tables["Retencion"].Columns.Contains(Resources.Language.COM_IMPORTECONCEPTO) && retencionRow["Importe"] != null)
                                                    {
                                                        comprobanteDetalle.Ret_Importe = retencionRow["Importe"].ToString() == string.Empty ? 0m : Convert.ToDecimal(retencionRow["Importe"].ToString());
                                                    }
                                                    var impuesto = new CLS_ImpuestoProducto_Info();
                                                    impuesto.Base = retencionRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO] == System.DBNull.Value ? Convert.ToDecimal(0) : Convert.ToDecimal(retencionRow[Resources.Language.COMPROBANTE_BASE_CONCEPTO].ToString());
                                                    if (ds.Tables["Retencion"].Columns.Contains(Resources.Language.COM_IMPORTECONCEPTO))
                                                    {
                                                        impuesto.Importe = retencionRow["Importe"] == System.DBNull.Value ? Convert.ToDecimal(0) : Convert.ToDecimal(retencionRow["Importe"].ToString());
                                                    }
                                                    if (retencionRow["Impuesto"] != null)
                                                    {
                                                        impuesto.Impuesto = retencionRow["Impuesto"] == System.DBNull.Value ? string.Empty : retencionRow["Impuesto"].ToString();
                                                    }
                                                    if (ds.Tables["Retencion"].Columns.Contains(Resources.Language.COMPROBANTE_TASA))
                                                    {
                                                        impuesto.TasaOCuota = retencionRow[Resources.Language.COMPROBANTE_TASA] == System.DBNull.Value ? Convert.ToDecimal(0) : Convert.ToDecimal(retencionRow[Resources.Language.COMPROBANTE_TASA].ToString());
                                                    }
                                                    impuesto.Tipo = Resources.Language.RETENCIONES_NAME;
                                                    if (retencionRow["TipoFactor"] != null)
                                                    {
                                                        impuesto.TipoFactor = retencionRow["TipoFactor"] == System.DBNull.Value ? string.Empty : retencionRow["TipoFactor"].ToString();
                                                    }
                                                    impuestoInfo.Add(impuesto);
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            // The list holds every transfer and withholding of this concept in the
                            // order they were read.
                            comprobanteDetalle.Impuesto = impuestoInfo;
                        }
                        Detalle.Add(comprobanteDetalle);
                    }
                    comProb.Detalle = Detalle;
                }
                // Returns the caller's record, or a new one when null was passed.
                return gComprobanteInfo;
            }
            catch (Exception ex)
            {
                // Failures propagate to the caller with their original exception type.
                throw ex;
            }
        }

        /// <summary>
        /// 3.2 counterpart. It takes FullFileName as XML text without the substitutions, also reads
        /// emisor and receptor addresses, and fills details without tax rows.
        /// </summary>
        public static MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo CreategComprobanteObject(MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo gComprobanteInfo, Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante Comprobante, string FullFileName, string TipoString)
        {
            try
            {
                MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_ComprobanteInfo comprobanteInfo = new MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_ComprobanteInfo();
                if (TipoString == Resources.Language.USTR_MODULO_OBJETO)
                {
                    comprobanteInfo.CFDXML = FullFileName;
                }
                else if (TipoString == Resources.Language.FILE_EXTENSIONXML)
                {
                    comprobanteInfo.CFDXML = FullFileName;
                }
                //Se remueve el nodo adenda en caso de que exita
                CLS_AddendaBAL addendaBal = new CLS_AddendaBAL();
                // Addenda and complements are removed before parsing, as in the 3.3 method.
                addendaBal.RemoveAddendaNode(comprobanteInfo);

                CLS_IoXMLBAL IoXMLBAL = new CLS_IoXMLBAL();
                IoXMLBAL.RemoveComplementosNode(ref comprobanteInfo);

                System.IO.StringReader sr = new System.IO.StringReader(comprobanteInfo.CFDXML);

                if (gComprobanteInfo == null) gComprobanteInfo = new CLS_gComprobanteInfo();
                var ds = new DataSet();

                // Parsed once, with no retry.
                ds.ReadXml(sr);

                Comprobante.serie = comprobanteInfo != null ? Comprobante.serie : string.Empty;

                if (gComprobanteInfo == null) gComprobanteInfo = new CLS_gComprobanteInfo();
                var comProb = gComprobanteInfo;
                comProb.CondicionesDePago = Comprobante.condicionesDePago;
                comProb.Descuento = Convert.ToDouble(Comprobante.descuento);
                // Address fields are read through DomicilioFiscal and Domicilio, so an invoice
                // lacking either object throws a NullReferenceException that propagates.
                comProb.EmisorCalle = Comprobante.Emisor.DomicilioFiscal.calle;
                comProb.EmisorCodigoPostal = Comprobante.Emisor.DomicilioFiscal.codigoPostal;
                comProb.EmisorColonia = Comprobante.Emisor.DomicilioFiscal.colonia;
                comProb.EmisorEstado = Comprobante.Emisor.DomicilioFiscal.estado;
                comProb.EmisorMunicipio = Comprobante.Emisor.DomicilioFiscal.municipio;
                comProb.EmisorNoExterior = Comprobante.Emisor.DomicilioFiscal.noExterior;
                comProb.EmisorPais = Comprobante.Emisor.DomicilioFiscal.pais;
                comProb.EmisorRazonSocial = Comprobante.Emisor.nombre;
                comProb.EmisorRFC = Comprobante.Emisor.rfc;
                comProb.InvoiceDate = Comprobante.fecha;
                // The stamp date is parsed by Convert.ToDateTime in the current culture, without
                // UTC conversion.
                comProb.FechaTimbrado = Convert.ToDateTime(ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_FTIMBRADO].ToString());
                comProb.Folio = Comprobante.folio;
                comProb.FormaDePago = Comprobante.formaDePago;
                comProb.IdgMaestra = 0;
                if (Comprobante.Impuestos.Traslados.Count > 0)
                {
                    comProb.Iva = 0;
                    foreach (var impuestoTras in Comprobante.Impuestos.Traslados)
                    {
                        if (impuestoTras.impuesto == MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA)
                        {
                            comProb.Iva += Convert.ToDouble(impuestoTras.importe);
                        }
                    }
                }
                // The certificate number, seals and UUID come from the first TFD row of this
                // method's DataSet.
                comProb.NoCertificadoSAT = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_NO_CERTIFICADO_SAT].ToString();
                comProb.ReceptorCalle = Comprobante.Receptor.Domicilio.calle;
                comProb.ReceptorCodigoPostal = Comprobante.Receptor.Domicilio.codigoPostal;
                comProb.ReceptorColonia = Comprobante.Receptor.Domicilio.colonia;
                comProb.ReceptorEstado = Comprobante.Receptor.Domicilio.estado;
                comProb.ReceptorMunicipio = Comprobante.Receptor.Domicilio.municipio;
                comProb.ReceptorNoExterior = Comprobante.Receptor.Domicilio.noExterior;
                comProb.ReceptorPais = Comprobante.Receptor.Domicilio.pais;
                comProb.ReceptorRazonSocial = Comprobante.Receptor.nombre;
                comProb.ReceptorRFC = Comprobante.Receptor.rfc;
                comProb.SelloCFD = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_SELLO_CFD].ToString();
                comProb.SelloSAT = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_SELLO_SAT].ToString();
                comProb.Serie = Comprobante.serie;
                comProb.Subtotal = Convert.ToDouble(Comprobante.subTotal);
                comProb.Total = Convert.ToDouble(Comprobante.total);
                comProb.UUID = ds.Tables[Resources.Language.TFD].Rows[0][Resources.Language.TFD_UUID].ToString();

                var Detalle = new List<CLS_gComprobanteDetalleInfo>();
                // The concepts table is used without an existence check, so XML without concepts
                // throws here. Column names are the lower-case 3.2 ones.
                foreach (DataRow row in ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Rows)
                {
                    CLS_gComprobanteDetalleInfo comprobanteDetalle = new CLS_gComprobanteDetalleInfo();
                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("noIdentificacion"))
                    {
                        comprobanteDetalle.NoIdentificacion = row["noIdentificacion"].ToString();
                    }
                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("cantidad"))
                    {
                        comprobanteDetalle.Cantidad = Convert.ToDouble(row["cantidad"].ToString());
                    }
                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("descripcion"))
                    {
                        comprobanteDetalle.Descripcion = row["descripcion"].ToString();
                    }
                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("importe"))
                    {
                        comprobanteDetalle.Importe = Convert.ToDouble(row["importe"].ToString());
                    }
                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("unidad"))
                    {
                        comprobanteDetalle.Unidad = row["unidad"].ToString();
                    }
                    if (ds.Tables[Resources.Language.CFDI_CONCEPTO_CONCEPTOS].Columns.Contains("valorUnitario"))
                    {
                        comprobanteDetalle.valorUnitario = Convert.ToDouble(row["valorUnitario"].ToString());
                    }
                    Detalle.Add(comprobanteDetalle);
                }
                comProb.Detalle = Detalle;
                // Returns the caller's record, or a new one when null was passed.
                return gComprobanteInfo;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Metodo para obtener los trasladados 
        /// </summary>
        public List<CLS_ImpuestosTrasladosInfo> GetImpuestosTrasladados()
        {
            // Returns the static list itself, not a copy, so changes the caller makes affect every
            // instance. It is null until a parse method or the property setter has assigned it.
            return ImpuestosTrasladados;
        }

        /// <summary>
        /// Método para obtener las retenciones 
        /// </summary>
        public List<CLS_ImpuestosRetencionesInfo> GetImpuestosRetenidos()
        {
            // Returns the shared static list, including any local withholdings appended by
            // SetRetencionesLocales33.
            return ImpuestosRetenidos;
        }

        public List<CLS_PagoSATInfo> GetPagos()
        {
            // Holds the last invoice's payments; after a 3.2 parse the list is empty.
            return Pagos;
        }

        public List<CLS_DoctoRelacionadoSATInfo> GetDoctosRelacionados()
        {
            // Holds only the documents of the last Pago parsed by GetXMLInfo3_3.
            return DoctosRelacionados;
        }

        public List<CLS_ImpuestosSATInfo> GetImpuestosPago()
        {
            // Holds only the tax summaries of the last Pago parsed by GetXMLInfo3_3.
            return ImpuestosPago;
        }

        public List<CLS_RetencionSATInfo> GetRetencionesPago()
        {
            // Returns the static list as last assigned through RetencionesPago; the parse methods
            // in this class do not assign it.
            return RetencionesPago;
        }

        public List<CLS_TrasladoSATInfo> GetTrasladosPago()
        {
            // Returns the static list as last assigned through TrasladosPago; the parse methods in
            // this class do not assign it.
            return TrasladosPago;
        }

        public List<CLS_gCFDIRelacionado_SATInfo> GetCFDIRelacionados()
        {
            // Returns whatever was assigned through gCFDIRelacionados, or null.
            return gCFDIRelacionados;
        }

        public List<CLS_ComercioExteriorSATInfo> GetComercioExteriorList()
        {
            // Holds one entry per foreign-trade or CartaPorte complement element of the last
            // parsed invoice.
            return ComercioExteriorList;
        }
    }
}

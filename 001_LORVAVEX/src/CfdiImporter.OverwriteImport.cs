/*
 * Imports downloaded CFDI XML files for one SAT process in batches. It polls the database until
 * both the download and the import are flagged finished and a batch comes back empty. Each file is
 * validated and parsed as version 3.3, or otherwise as 3.2, then saved through Save2: once in the
 * plain case, or once per payment or payroll item with suffixed UUIDs. The file is then deleted or
 * moved, and its outcome goes to the process record and the bitacora log. When the file quota is
 * reached, a new import is launched and the loop exits by throwing newProcessMarker, which the
 * final block recognizes so that it skips its own status update.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using ComprobanteEmisor = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor;
using ComprobanteReceptor = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor;
using t_Ubicacion = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion;

internal sealed partial class CfdiImporter {

    /// <summary>
    /// Runs the whole import loop for one CFDI direction. tipoCFDI picks the folder the XML files
    /// are read from and the rows requested from the database. Received imports also save cancelled
    /// comprobantes after each batch. Errors for a single file are caught inside the loop, so one
    /// bad file does not stop the batch. Any other exception ends the method and is stored in
    /// this.errorMessage.
    /// </summary>
    private void ImportDownloadedCfdis(CLS_SATProcess.CFDIType tipoCFDI) {
        try {
            // The license check is computed once here. It configures the DAL and BAL objects,
            // enables ExtractNumOrden and decides whether a payroll header table name is resolved.
            bool isMISATIX = CONFIG.LicenseSerial.Contains("MISATIX");
            CLS_AddendaNumOrden_Info comercial = new CLS_AddendaNumOrden_Info();
            CLS_BitacoraInfo objBitacoraINFO;
            cfdv3_2.Comprobante cfdiXSD_32 = new cfdv3_2.Comprobante();
            CLS_gMaestraInfo gMaestraINFO;
            cfdv3_3.Comprobante cfdiXSD_33 = new cfdv3_3.Comprobante();
            CLS_gComprobanteInfo gComprobanteInfo;
            CLS_ValesDeDespensa_Info valesDeDespensa = new CLS_ValesDeDespensa_Info();
            CLS_IoXML_BAL CLS_IoXML_BAL;
            List<CLS_ComercioExteriorSATInfo> lstComercioExteriorSATInfo;
            List<CLS_PagoSATInfo> lstPagoSATInfo;
            cfdv3_2.ComprobanteConcepto comprobanteConceptoInfo32;
            CLS_Bitacora_BAL bitacoraBal = new CLS_Bitacora_BAL { ConnectionString = CONFIG.CONN_STRING_BOOK };
            CLS_SATProcess_DAL satProcessDAL = new CLS_SATProcess_DAL {IsMISATIX = isMISATIX};
            string errorMessage = string.Empty;
            objBitacoraINFO = new CLS_BitacoraInfo();
            gMaestraINFO = new CLS_gMaestraInfo();
            CLS_gMaestraSAT_BAL maestraSatBal = new CLS_gMaestraSAT_BAL();
            maestraSatBal.SetIsMisatix(isMISATIX);
            CLS_gMaestraSAT_DAL methods = new CLS_gMaestraSAT_DAL();
            CLS_CompaniaBAL companiaNegocioBAL = new CLS_CompaniaBAL();
            CLS_CompaniaInfo companiaInfo = companiaNegocioBAL.GetCompaniaInfo();
            // Stored in the shared field and read again at the start of every batch, so
            // configuration changes apply to later batches.
            generalConfig = generalConfigBal.GetGeneralConfigInfo();
            List<CLS_AgrupacionesInfo> lsAgrupaciones = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
            List<CLS_CompConInfo> lsCompany = new CLS_ComConBAL().GetEntityObjects();
            CLS_EstadoDeCuentaCombustibleInfo estadoCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();
            // When the configured folder is the literal "CurrentSetup", it is placed under the
            // working directory; otherwise the configured path is used as is. In both cases
            // processId is appended. Example: "D:\XML" with processId 42 gives "D:\XML\42\", while
            // "CurrentSetup" with working directory "C:\App" gives "C:\App\CurrentSetup\42\".
            this.issuedInvoicesFolder = generalConfig.FolderFacturasEmitidas == "CurrentSetup" ? this.GetWorkingDirectory() + @"\" + generalConfig.FolderFacturasEmitidas + @"\" + this.processId + @"\" : generalConfig.FolderFacturasEmitidas + @"\" + this.processId + @"\";
            this.receivedInvoicesFolder = generalConfig.FolderFacturasRecibidas == "CurrentSetup" ? this.GetWorkingDirectory() + @"\" + generalConfig.FolderFacturasRecibidas + @"\" + this.processId + @"\" : generalConfig.FolderFacturasRecibidas + @"\" + this.processId + @"\";
            this.issuedRetentionsFolder = generalConfig.FolderRetencionesEmitidas == "CurrentSetup" ? this.GetWorkingDirectory() + @"\" + generalConfig.FolderRetencionesEmitidas + @"\" + this.processId + @"\" : generalConfig.FolderRetencionesEmitidas + @"\" + this.processId;
            this.receivedRetentionsFolder = generalConfig.FolderRetencionesRecibidas == "CurrentSetup" ? this.GetWorkingDirectory() + @"\" + generalConfig.FolderRetencionesRecibidas + @"\" + this.processId + @"\" : generalConfig.FolderRetencionesRecibidas + @"\" + this.processId + @"\";
            DirectoryInfo emitidasFolderInfo = new DirectoryInfo(this.issuedInvoicesFolder);
            DirectoryInfo dirInfoRecibidas = new DirectoryInfo(this.receivedInvoicesFolder);
            DirectoryInfo directoryInfo = tipoCFDI == CLS_SATProcess.CFDIType.Emitted ? emitidasFolderInfo : dirInfoRecibidas;
            // If the query fails, GetProcessTable returns an empty table and Rows[0] throws. The
            // outer catch turns that into the process error message.
            DataRow generalSettings = this.GetProcessTable().Rows[0];
            this.importClient = Convert.ToBoolean(generalSettings["ImportClient"]);
            this.importSupplier = Convert.ToBoolean(generalSettings["ImportSupplier"]);
            this.importEmployee = Convert.ToBoolean(generalSettings["ImportEmployee"]);
            this.importProduct = Convert.ToBoolean(generalSettings["ImportProduct"]);
            this.importSupplierProduct = Convert.ToBoolean(generalSettings["SupplierProduct"]);
            this.importEmployeeConcept = Convert.ToBoolean(generalSettings["EmployeeConcept"]);
            // These two flags feed the loop condition and are refreshed from the process row at
            // the end of every batch.
            this.importFinished = Convert.ToBoolean(generalSettings["IsCloseCompleted"]);
            this.downloadFinished = Convert.ToBoolean(generalSettings["IsReadyToClose"]);
            // When false, files that import successfully are deleted after processing. Failed
            // files are moved either way.
            bool keepXml = Convert.ToBoolean(generalSettings["KeepXML"]);
            // utilImport gathers client, product, supplier and employee data from each XML through
            // ReadXML. It writes that data once per batch in ImportData, and only for the
            // categories whose flags are true.
            this.utilImport = new CLS_UtilImport {
                CallBack = new CLS_BackgroundCallBack(),
                CompanyInfo = companiaInfo,
                ImportClient = Convert.ToBoolean(generalSettings["ImportClient"]),
                ImportProduct = Convert.ToBoolean(generalSettings["ImportProduct"]),
                ImportSupplier = Convert.ToBoolean(generalSettings["ImportSupplier"]),
                ImportSupplierProduct = Convert.ToBoolean(generalSettings["SupplierProduct"]),
                ImportEmployee = Convert.ToBoolean(generalSettings["ImportEmployee"]),
                ImportEmployeeConcept = Convert.ToBoolean(generalSettings["EmployeeConcept"])
            };
            // Creates the six book datasets that are kept in fields for the rest of the run.
            this.InitializeBookDatasets(maestraSatBal);
            var downloadList = new List<string[]>();
            // Starting at 1 guarantees at least one batch is fetched, even if both flags are
            // already true.
            int recordCount = 1;
            // The loop keeps going while either flag is false or the last batch returned rows. It
            // ends normally only when both flags are true and a fetch returns nothing. The quota
            // exception is the other way out.
            while (!this.downloadFinished || !this.importFinished || (recordCount > 0)) {
                List<string> invoiceList = new List<string>();
                downloadList = new List<string[]>();
                // Fetches up to downloadBatch pending rows for this process and direction. A null
                // table is treated like an empty batch.
                DataTable downloadedRows = satProcessDAL.GetDownloadedCFDIs(this.processId, (int)tipoCFDI, this.downloadBatch);
                recordCount = downloadedRows != null ? downloadedRows.Rows.Count : 0;
                if (downloadedRows != null && downloadedRows.Rows.Count > 0) {
                    foreach (DataRow downloadedCfdi in downloadedRows.Rows) {
                        // The expected file path is the chosen folder plus UUID plus ".xml". The
                        // file may not exist; that case is handled per file below.
                        invoiceList.Add(string.Format("{0}\\{1}.xml", directoryInfo.FullName, downloadedCfdi["UUID"].ToString()));
                        // Rows flagged IsCourtesy are also collected as a UUID/Path pair, with a
                        // DBNull path stored as empty. They are handed to MarkMasterCancelled
                        // after the batch.
                        if ((bool)downloadedCfdi["IsCourtesy"]) {
                            downloadList.Add(new[] { downloadedCfdi["UUID"].ToString(), downloadedCfdi["Path"] == DBNull.Value ? string.Empty : downloadedCfdi["Path"].ToString() });
                        }
                    }
                }
                generalConfig = generalConfigBal.GetGeneralConfigInfo();
                foreach (string invoicePath in invoiceList) {
                    // The counter runs across all batches and includes failed and missing files.
                    // It is compared with maxFilesPerProcess after each batch.
                    this.filesProcessed++;
                    errorMessage = string.Empty;
                    // isCopy becomes false only when the file is missing, which makes the finally
                    // block skip the delete and move steps.
                    var isCopy = true;
                    try {
                        // Takes the UUID from the file name, between the last backslash and the
                        // last dot. Example: "C:\x\42\ABC-123.xml" yields "ABC-123". After a
                        // successful parse, it is replaced by the UUID read from the XML.
                        this.currentUuid = invoicePath.Substring(
                            invoicePath.LastIndexOf("\\") + 1,
                            invoicePath.LastIndexOf(".") - invoicePath.LastIndexOf("\\") - 1
                        );
                        // A missing file is reported as failed without any file handling, because
                        // isCopy is already false.
                        if (!File.Exists(invoicePath)) {
                            isCopy = false;
                            throw new Exception("Archivo no encontrado");
                        }
                        // Resetting gMaestraINFO to null lets the finally block tell that nothing
                        // was parsed for this file. It then falls back to an empty XML and the
                        // "Descarga" origin.
                        objBitacoraINFO = new CLS_BitacoraInfo();
                        gMaestraINFO = null;
                        // A new instance is made for each file. The tax, payment and foreign-trade
                        // lists read after parsing come from this instance.
                        CLS_IoXML_BAL = new CLS_IoXML_BAL {
                            FacturakInfo = companiaInfo,
                            GralConfig = generalConfig,
                            AgrupacionesList = lsAgrupaciones,
                            CompanyList = lsCompany
                        };
                        if (CLS_IoXML_BAL.IsValid(invoicePath)) {
                            // The raw XML text is kept on the master record. The base comprobante
                            // built from it is then refined by the version-specific path below.
                            gMaestraINFO = new CLS_gMaestraInfo {XML = CLS_IoXML_BAL.ReadTextFile(invoicePath, null)};
                            gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraINFO, 0);
                            cfdiXSD_33 = new cfdv3_3.Comprobante();
                            cfdiXSD_32 = new cfdv3_2.Comprobante();
                            // Only the exact string "3.3" takes the 3.3 path. Every other value,
                            // including an unrecognized version, is loaded with the 3.2 model.
                            string versionComprobante = maestraSatBal.GetVersionComprobante(gMaestraINFO.XML);
                            if (versionComprobante == "3.3") {
                                cfdiXSD_33 = cfdv3_3.Comprobante.LoadFromFile(invoicePath);
                                gMaestraINFO = CLS_IoXML_BAL.GetXMLInfo3_3(gMaestraINFO, cfdiXSD_33, objBitacoraINFO);
                                CLS_IoXML_BAL.SetImpuestoISH(ref gMaestraINFO, cfdiXSD_33);
                                CLS_IoXML_BAL.SetRetencionesLocales33(cfdiXSD_33);
                                CLS_IoXML_BAL.SetTrasladosLocales33(cfdiXSD_33);
                                gComprobanteInfo = CLS_IoXML_BAL.CreategComprobanteObject3_3(gComprobanteInfo, cfdiXSD_33, invoicePath);
                                // From here on, the moved file name, the process update and the
                                // log entry all use the UUID parsed from the document.
                                this.currentUuid = gMaestraINFO.uuid;
                                if (isMISATIX) {
                                    // The order-number object is passed in and returned, so the
                                    // same instance carries over between files unless
                                    // ExtractNumOrden replaces it.
                                    comercial = this.ExtractNumOrden(gMaestraINFO, comercial);
                                }
                                valesDeDespensa = this.ParseVoucher(gMaestraINFO);
                                // The fuel statement is parsed only when the configuration enables
                                // it. A null result sets a flag on the DAL that is passed on to
                                // the later save.
                                if(generalConfig.EstadoDeCuentaCombustible){
                                    estadoCombustibleInfo = this.ParseFuelStatement(gMaestraINFO);
                                    if (estadoCombustibleInfo==null) satProcessDAL.IsNullEstadoDeCuentaCombustible = true;
                                }
                            } else {
                                cfdiXSD_32 = cfdv3_2.Comprobante.LoadFromFile(invoicePath);
                                gMaestraINFO = CLS_IoXML_BAL.GetXMLInfo(gMaestraINFO, cfdiXSD_32, objBitacoraINFO);
                                CLS_IoXML_BAL.SetImpuestoISH(ref gMaestraINFO, cfdiXSD_32);
                                CLS_IoXML_BAL.SetTrasladosLocales32(cfdiXSD_32);
                                gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, cfdiXSD_32, invoicePath);
                                this.currentUuid = gMaestraINFO.uuid;
                                if (isMISATIX) {
                                    comercial = this.ExtractNumOrden(gMaestraINFO, comercial);
                                }
                                valesDeDespensa = this.ParseVoucher(gMaestraINFO);
                                if(generalConfig.EstadoDeCuentaCombustible){
                                    estadoCombustibleInfo = this.ParseFuelStatement(gMaestraINFO);
                                    if (estadoCombustibleInfo==null) satProcessDAL.IsNullEstadoDeCuentaCombustible = true;
                                }
                            }
                            // These lists are filled by the version-specific calls above, so they
                            // must be read only after that branch has run.
                            List<CLS_ImpuestosTrasladosInfo> lstImpuestosTrasladosInfo = CLS_IoXML_BAL.GetImpuestosTrasladados();
                            List<CLS_ImpuestosRetencionesInfo> lstImpuestosRetencionesInfo = CLS_IoXML_BAL.GetImpuestosRetenidos();
                            lstPagoSATInfo = CLS_IoXML_BAL.GetPagos();
                            lstComercioExteriorSATInfo = CLS_IoXML_BAL.GetComercioExteriorList();
                            masterData.GetHeaderTableName("bok_vwRetenciones");
                            masterData.GetHeaderTableName("bok_vwRetencionesAdeudos");
                            // The resolved physical table names are passed by position into Save2.
                            // Their order in the calls below must match its parameter list.
                            string tablaDocumentosEncabezado = masterData.GetHeaderTableName("bok_vwSATProcess_Document");
                            string tablaDocumentosDetalles = masterData.GetDetailTableName("bok_vwSATProcess_Document");
                            string pagosSATTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentPago");
                            string comercioExteriorSATTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentComercioExterior");
                            string comercioExteriorSATMercanciasTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentComercioExteriorMercancias");
                            string noIdentificacionesSATTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentComercioExteriorMercanciaNoIdentificacion");
                            string cantidadAduanasSATTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentComercioExteriorMercanciaCantidadAduanas");
                            string fraccionArancelariasSATTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentComercioExteriorMercanciaFraccionArancelarias");
                            string unidadAduanasTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentComercioExteriorMercanciaUnidadAduana");
                            string cuentasPredialesTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentComercioExteriorMercanciaCuentaPredial");
                            string documentosRelacionadosTableName = masterData.GetHeaderTableName("bok_vwSATProcess_DocumentosRelacionados");
                            string retencionesEncabezado = masterData.GetHeaderTableName("bok_vwCFDIRetenciones");
                            // The payroll header table is resolved only under the MISATIX license.
                            // Otherwise an empty name goes to Save2.
                            string nominasEncabezadoTableName = isMISATIX ? masterData.GetHeaderTableName("bok_vwNomina12") : string.Empty;
                            //Vales De Despensa
                            string valesDeDespensaHeader = masterData.GetHeaderTableName("bok_vwDespensaHeader");
                            string valesDeDespensaDetalle = masterData.GetDetailTableName("bok_vwDespensaHeader");
                            string valesDeDespensaDetalleDetalle = masterData.GetHeaderTableName("bok_vwDespensaDetalle");
                            // The payroll builders take a 3.2 comprobante, so Comprobantexsd is
                            // the common input for both versions. nominaEntity stays empty unless
                            // a per-entity save supplies one.
                            CLS_ReciboSAT_BAL Objerecibo = new CLS_ReciboSAT_BAL();
                            var Comprobantexsd = new cfdv3_2.Comprobante();
                            List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> nominaList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                            var nominaEntity = new CFDLib.Entities.NominaEntity();
                            List<CFDLib.Entities.NominaEntity> nominaEntityList = new List<CFDLib.Entities.NominaEntity>();
                            // Payroll is looked for only in documents whose origin is
                            // "Electrónica". For other origins, both payroll lists stay empty and
                            // the plain save path is used.
                            if (gMaestraINFO.Origen == "Electrónica") {
                                // A 3.3 document is projected onto a 3.2 model. Complemento,
                                // issuer, receiver, series, currency, payment terms, totals and
                                // line items are copied; the receiver address required by that
                                // model is filled with empty strings.
                                if (versionComprobante == "3.3") {
                                    Comprobantexsd.Complemento = new cfdv3_2.ComprobanteComplemento();
                                    Comprobantexsd.Complemento.Any = cfdiXSD_33.Complemento.Any;
                                    Comprobantexsd.Emisor = new ComprobanteEmisor();
                                    Comprobantexsd.Emisor.rfc = cfdiXSD_33.Emisor.Rfc;
                                    Comprobantexsd.Emisor.nombre = cfdiXSD_33.Emisor.Nombre;
                                    Comprobantexsd.Receptor = new ComprobanteReceptor();
                                    Comprobantexsd.Receptor.rfc = cfdiXSD_33.Receptor.Rfc;
                                    Comprobantexsd.Receptor.nombre = cfdiXSD_33.Receptor.Nombre;
                                    Comprobantexsd.Receptor.Domicilio = new t_Ubicacion();
                                    Comprobantexsd.Receptor.Domicilio.calle = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.noExterior = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.noInterior = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.referencia = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.colonia = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.localidad = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.municipio = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.estado = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.pais = string.Empty;
                                    Comprobantexsd.Receptor.Domicilio.codigoPostal = string.Empty;
                                    Comprobantexsd.serie = cfdiXSD_33.Serie;
                                    Comprobantexsd.folio = cfdiXSD_33.Folio;
                                    Comprobantexsd.Moneda = cfdiXSD_33.Moneda;
                                    // The exchange rate is numeric in the 3.3 model and stored as
                                    // text in the 3.2 model.
                                    Comprobantexsd.TipoCambio = cfdiXSD_33.TipoCambio.ToString();
                                    Comprobantexsd.metodoDePago = cfdiXSD_33.MetodoPago;
                                    Comprobantexsd.condicionesDePago = cfdiXSD_33.CondicionesDePago;
                                    Comprobantexsd.formaDePago = cfdiXSD_33.FormaPago;
                                    Comprobantexsd.subTotal = cfdiXSD_33.SubTotal;
                                    Comprobantexsd.total = cfdiXSD_33.Total;
                                    Comprobantexsd.Conceptos = new List<cfdv3_2.ComprobanteConcepto>();
                                    foreach (cfdv3_3.ComprobanteConcepto concepto in cfdiXSD_33.Conceptos) {
                                        comprobanteConceptoInfo32 = new cfdv3_2.ComprobanteConcepto();
                                        comprobanteConceptoInfo32.cantidad = concepto.Cantidad;
                                        comprobanteConceptoInfo32.descripcion = concepto.Descripcion;
                                        comprobanteConceptoInfo32.importe = concepto.Importe;
                                        comprobanteConceptoInfo32.noIdentificacion = concepto.NoIdentificacion;
                                        // The 3.3 unit key is placed in the 3.2 unidad field.
                                        comprobanteConceptoInfo32.unidad = concepto.ClaveUnidad;
                                        comprobanteConceptoInfo32.valorUnitario = concepto.ValorUnitario;
                                        Comprobantexsd.Conceptos.Add(comprobanteConceptoInfo32);                                        
                                    }
                                    // Indexing [0] needs at least one concepto. An empty list
                                    // throws, and the file is recorded as failed.
                                    Comprobantexsd.Conceptos[0].descripcion = cfdiXSD_33.Conceptos[0].Descripcion;
                                }
                                else {
                                    // The 3.2 path reuses the parsed object itself rather than
                                    // building a copy.
                                    Comprobantexsd = cfdiXSD_32;
                                }
                                DataSet Ds = new DataSet();
                                // ReadXml builds tables from the XML structure. Payroll is
                                // detected only when that yields a "bok_vwNomina12" table with at
                                // least one row and a VersionNomina column.
                                Ds.ReadXml(invoicePath);
                                if (Ds != null && Ds.Tables.Contains("bok_vwNomina12") && Ds.Tables["bok_vwNomina12"].Rows.Count > 0 && Ds.Tables["bok_vwNomina12"].Columns.Contains("VersionNomina")) {
                                    // Version "1.2" produces the Nomina12 list from the DataSet.
                                    // Any other version is parsed again from the file path into
                                    // the older entity list.
                                    if (Ds.Tables["bok_vwNomina12"].Rows[0]["VersionNomina"].ToString() == "1.2") {
                                        nominaList = Objerecibo.CreateNomina12Object3_3_List(Ds, Comprobantexsd);
                                    }
                                    else {
                                        nominaEntityList = Objerecibo.CreateNominaObject_List(invoicePath, Comprobantexsd);
                                    }
                                }
                            }
                            //Guardar el documento en la Base de Datos.
                            int rowCount = 0;
                            // Without payments or payroll, the document is saved once. This is the
                            // only call that passes the order number, vouchers and fuel statement;
                            // the split saves below pass null or empty for them.
                            if (lstPagoSATInfo.Count == 0 && nominaList.Count == 0 && nominaEntityList.Count == 0) {
                                // Save2 reports failure through its returned string. A non-empty
                                // value is rethrown so that the per-file catch marks the file as
                                // failed.
                                var strMensajeError = methods.Save2(gMaestraINFO, gComprobanteInfo, lstImpuestosTrasladosInfo, lstImpuestosRetencionesInfo, "bok_vwRetenciones", "bok_vwRetencionesAdeudos", tablaDocumentosEncabezado, tablaDocumentosDetalles, retencionesEncabezado, pagosSATTableName, comercioExteriorSATTableName, comercioExteriorSATMercanciasTableName, noIdentificacionesSATTableName, cantidadAduanasSATTableName, ref rowCount, lstPagoSATInfo, nominaList, fraccionArancelariasSATTableName, Comprobantexsd, nominaEntity, lstComercioExteriorSATInfo, unidadAduanasTableName, cuentasPredialesTableName, documentosRelacionadosTableName, comercial, nominasEncabezadoTableName, valesDeDespensa, valesDeDespensaHeader, valesDeDespensaDetalle, estadoCombustibleInfo, valesDeDespensaDetalleDetalle);
                                if (!string.IsNullOrEmpty(strMensajeError)) {
                                    throw new Exception(strMensajeError);
                                }
                            } else {
                                // The original UUID is kept so that each extra record can derive
                                // its own suffixed key.
                                string uuid = gMaestraINFO.uuid;
                                if (lstPagoSATInfo.Count > 0) {
                                    // Each payment is saved as a separate record. The first keeps
                                    // the UUID and later ones get "-j". Example: UUID "ABC" with
                                    // three payments is saved as "ABC", "ABC-1" and "ABC-2".
                                    for (int j = 0; j < lstPagoSATInfo.Count; j++) {
                                        List<CLS_PagoSATInfo> newPagoSATInfolist;
                                        newPagoSATInfolist = new List<CLS_PagoSATInfo>();
                                        newPagoSATInfolist.Add(lstPagoSATInfo[j]);
                                        if (j > 0) {
                                            // The master record and the comprobante record are
                                            // renamed together so that both rows of each save
                                            // share one key.
                                            gMaestraINFO.uuid = string.Format("{0}-{1}", uuid, j.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", uuid, j.ToString());
                                        }
                                        var strMensajeError = methods.Save2(gMaestraINFO, gComprobanteInfo, lstImpuestosTrasladosInfo, lstImpuestosRetencionesInfo, "bok_vwRetenciones", "bok_vwRetencionesAdeudos", tablaDocumentosEncabezado, tablaDocumentosDetalles, retencionesEncabezado, pagosSATTableName, comercioExteriorSATTableName, comercioExteriorSATMercanciasTableName, noIdentificacionesSATTableName, cantidadAduanasSATTableName, ref rowCount, newPagoSATInfolist, nominaList, fraccionArancelariasSATTableName, Comprobantexsd, nominaEntity, lstComercioExteriorSATInfo, unidadAduanasTableName, cuentasPredialesTableName, documentosRelacionadosTableName, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);
                                        if (!string.IsNullOrEmpty(strMensajeError)) {
                                            throw new Exception(strMensajeError);
                                        }
                                    }
                                }
                                // Nomina 1.2 items follow the same one-save-per-item scheme. Each
                                // save gets a single-item list, while the full payment list is
                                // passed unchanged.
                                if (nominaList.Count > 0) {
                                    for (int j = 0; j < nominaList.Count; j++) {
                                        List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> lstNominaInfo;
                                        lstNominaInfo = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                        lstNominaInfo.Add(nominaList[j]);
                                        if (j > 0) {
                                            gMaestraINFO.uuid = string.Format("{0}-{1}", uuid, j.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", uuid, j.ToString());
                                        }
                                        var strMensajeError = methods.Save2(gMaestraINFO, gComprobanteInfo, lstImpuestosTrasladosInfo, lstImpuestosRetencionesInfo, "bok_vwRetenciones", "bok_vwRetencionesAdeudos", tablaDocumentosEncabezado, tablaDocumentosDetalles, retencionesEncabezado, pagosSATTableName, comercioExteriorSATTableName, comercioExteriorSATMercanciasTableName, noIdentificacionesSATTableName, cantidadAduanasSATTableName, ref rowCount, lstPagoSATInfo, lstNominaInfo, fraccionArancelariasSATTableName, Comprobantexsd, nominaEntity, lstComercioExteriorSATInfo, unidadAduanasTableName, cuentasPredialesTableName, documentosRelacionadosTableName, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);
                                        if (!string.IsNullOrEmpty(strMensajeError)) {
                                            throw new Exception(strMensajeError);
                                        }
                                    }
                                }
                                // Each older payroll entity is passed as the single nominaEntity
                                // argument, with the same "-j" suffixing from the second item on.
                                if (nominaEntityList.Count > 0) {
                                    for (int j = 0; j < nominaEntityList.Count; j++) {
                                        if (j > 0) {
                                            gMaestraINFO.uuid = string.Format("{0}-{1}", uuid, j.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", uuid, j.ToString());
                                        }
                                        var strMensajeError = methods.Save2(gMaestraINFO, gComprobanteInfo, lstImpuestosTrasladosInfo, lstImpuestosRetencionesInfo, "bok_vwRetenciones", "bok_vwRetencionesAdeudos", tablaDocumentosEncabezado, tablaDocumentosDetalles, retencionesEncabezado, pagosSATTableName, comercioExteriorSATTableName, comercioExteriorSATMercanciasTableName, noIdentificacionesSATTableName, cantidadAduanasSATTableName, ref rowCount, lstPagoSATInfo, nominaList, fraccionArancelariasSATTableName, Comprobantexsd, nominaEntityList[j], lstComercioExteriorSATInfo, unidadAduanasTableName, cuentasPredialesTableName, documentosRelacionadosTableName, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);
                                        if (!string.IsNullOrEmpty(strMensajeError)) {
                                            throw new Exception(strMensajeError);
                                        }
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(gMaestraINFO.XML)) {
                                // Catalog extraction runs only if at least one import flag is set.
                                // The collected data is written later, in ImportData, after the
                                // whole batch.
                                if (this.utilImport.ImportClient || this.utilImport.ImportProduct || this.utilImport.ImportSupplier || this.utilImport.ImportSupplierProduct || this.utilImport.ImportEmployee || this.utilImport.ImportEmployeeConcept) {
                                    this.utilImport.ReadXML(gMaestraINFO.XML, 0);
                                }
                            }
                        } else {
                            throw new Exception("Archivo XML no válido");
                        }
                    } catch (Exception exc) {
                        // The message is cut to 100 characters with "..." and SQL-escaped before
                        // it is stored in the process and log tables.
                        errorMessage = Funciones.sqlEscape(Funciones.StringLimit(exc.Message, 100, "..."));
                    } finally {
                        // Runs after both success and failure, so every file gets a status update
                        // and a log entry.
                        if (isCopy) {
                            // Failed files go to a "comprobantes_recibidos" folder under the
                            // issued-invoices setting, whatever tipoCFDI is. The folder is created
                            // on first use.
                            string newPath = string.Format(@"{0}\comprobantes_recibidos\", generalConfig.FolderFacturasEmitidas);
                            if (!Directory.Exists(newPath)) {
                                Directory.CreateDirectory(newPath);
                            }
                            string newFileName = Path.Combine(newPath, string.Format("{0}.xml", this.currentUuid));
                            // Any earlier file with the same UUID is removed first, because
                            // File.Move throws when the destination already exists. This removal
                            // also happens on success.
                            if (File.Exists(newFileName)) {
                                File.Delete(newFileName);
                            }
                            // On success, the source is deleted unless KeepXML is set. On failure,
                            // it is moved to the folder above.
                            if (string.IsNullOrEmpty(errorMessage)) {
                                if (!keepXml && File.Exists(invoicePath)) File.Delete(invoicePath);
                            } else {
                                if (File.Exists(invoicePath)) File.Move(invoicePath, newFileName);
                            }
                            // On failure, the message gets the destination path appended before it
                            // is recorded.
                            errorMessage = (string.IsNullOrEmpty(errorMessage))
                                ? errorMessage
                                : string.Format("{0} (El archivo fue movido a la ruta: {1})", errorMessage, newFileName);
                            if (!string.IsNullOrEmpty(errorMessage)) {
                                // Records the per-UUID result in the process: false with the
                                // message, or true with "Success".
                                this.UpdateProcessCfdi(false, errorMessage, this.currentUuid);
                            } else {
                                this.UpdateProcessCfdi(true, "Success", this.currentUuid);
                            }
                        } else {
                            // Reached only for a missing file. The status is set to failed with
                            // the not-found message, and no file is touched.
                            this.UpdateProcessCfdi(false, errorMessage, this.currentUuid);
                        }
                        // One log entry is written for every file, whether it succeeded or failed,
                        // timestamped with the import time.
                        objBitacoraINFO = new CLS_BitacoraInfo {
                                Message = string.IsNullOrEmpty(errorMessage) ? "Success" : errorMessage,
                                Evento = "Procesado",
                                FileName = string.Format("{0}.xml", this.currentUuid),
                                FullFileName = invoicePath,
                                FechaImportacion = DateTime.Now
                        };
                        // gMaestraINFO is null when parsing never started, for example for a
                        // missing or invalid file. The XML then defaults to empty and the origin
                        // to "Descarga".
                        if (gMaestraINFO != null) {
                            objBitacoraINFO.XML = string.IsNullOrEmpty(gMaestraINFO.XML) ? string.Empty : gMaestraINFO.XML;
                            objBitacoraINFO.Origen = string.IsNullOrEmpty(gMaestraINFO.Origen) ? "Descarga" : gMaestraINFO.Origen;
                        }
                        else {
                            objBitacoraINFO.XML = string.Empty;
                            objBitacoraINFO.Origen = "Descarga";
                        }
                        objBitacoraINFO.FechaDeEvento = DateTime.Now;
                        objBitacoraINFO.Usuario = gUsuario.Login;
                        bitacoraBal.Save(objBitacoraINFO);
                    }
                }
                // Writes the catalog data collected from every successfully parsed file in this
                // batch.
                this.utilImport.ImportData();
                if (downloadList.Count > 0) {
                    this.MarkMasterCancelled(downloadList);
                }
                if (tipoCFDI == CLS_SATProcess.CFDIType.Received) {
                    // For received imports, the comprobantes reported as cancelled for this
                    // process are read and passed to Save4 after every batch.
                    methods.Save4(methods.GetComprobanteCancelado(this.processId));
                }
                // Once the quota is reached, a new import of the same direction is launched for
                // this process ID. The throw then leaves the loop; it carries newProcessMarker so
                // the final block knows the work was handed off.
                if (this.filesProcessed >= this.maxFilesPerProcess) {
                    CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                    CLS_SATProcess.CurrentSettings.Id = this.processId;
                    if (tipoCFDI == CLS_SATProcess.CFDIType.Emitted) {                        
                        CLS_SATProcess.LaunchImport();
                    }
                    if (tipoCFDI == CLS_SATProcess.CFDIType.Received) {
                        CLS_SATProcess.LaunchImportReceived();
                    }
                    throw new Exception(this.newProcessMarker);
                }
                // The flags are re-read from the process row so that the loop condition sees the
                // latest download and close state.
                DataTable processTable = this.GetProcessTable();
                this.importFinished = Convert.ToBoolean(processTable.Rows[0]["IsCloseCompleted"]);
                this.downloadFinished = Convert.ToBoolean(processTable.Rows[0]["IsReadyToClose"]);

                if (recordCount == 0) {
                    // Sleeps ten seconds only after an empty batch, so polling slows down while
                    // waiting for downloads, and batches that return rows follow each other at
                    // once.
                    System.Threading.Thread.Sleep(10000);
                }
            }
        }
        catch (Exception exc) {
            // This sets the instance field, not the per-file local. The prefix does not hide the
            // marker text, so the Contains check below still finds it.
            this.errorMessage = Funciones.sqlEscape(string.Format("Ha ocurrido un error al procesar {0}", exc.Message));
        }
        finally {
            // Skipped after a handoff, so the old run does not write a final status over the
            // process the new run is handling.
            if (!this.errorMessage.Contains(this.newProcessMarker)) {
                // An empty message records a clean finish. A non-empty one is also appended to the
                // process messages.
                this.UpdateImportProcess(this.processId, (int)tipoCFDI, this.errorMessage);
                if (!string.IsNullOrEmpty(this.errorMessage)) {
                    CLS_SATProcess_DAL.AddMssgToProcess(this.processId, this.errorMessage);
                }
            }
        }
    }

    /// <summary>
    /// Creates six book datasets on the BAL's connection string, each from a view name with the
    /// "bok_vw" prefix argument. clientsBook and suppliersBook are built from the same view.
    /// </summary>
    private void InitializeBookDatasets(CLS_gMaestraSAT_BAL maestraSatBal) {
        this.clientsBook = new CLS_BookDataset("bok_vwRetenciones", "bok_vw", null, maestraSatBal.ConnectionString);
        this.suppliersBook = new CLS_BookDataset("bok_vwRetenciones", "bok_vw", null, maestraSatBal.ConnectionString);
        this.employeesBook = new CLS_BookDataset("bok_vwRetencionesComplemento", "bok_vw", null, maestraSatBal.ConnectionString);
        this.productsBook = new CLS_BookDataset("bok_vwCFDIRetenciones", "bok_vw", null, maestraSatBal.ConnectionString);
        this.supplierProductsBook = new CLS_BookDataset("bok_vwCFDIRetencionesCFDIRelacionado", "bok_vw", null, maestraSatBal.ConnectionString);
        this.employeeProductsBook = new CLS_BookDataset("bok_vwCFDIRetencionesHeader", "bok_vw", null, maestraSatBal.ConnectionString);
    }
    /// <summary>
    /// Builds a new, unattached row with the table's schema, copying every column from the row at
    /// rowIndex except Guid. Id is then set to rowIndex + 1. Example: cloning row 0 gives Id 1. The
    /// caller must add the row to a table itself.
    /// </summary>
    private DataRow CloneRow(DataTable table, int rowIndex) {
        DataRow dataRow = table.NewRow();
        foreach (DataColumn dataColumn in table.Columns) {
            if (dataColumn.ColumnName != "Guid") {
                dataRow[dataColumn.ColumnName] = table.Rows[rowIndex][dataColumn.ColumnName];
            }
            // This check comes after the copy, so it overwrites the value just copied into Id.
            if (dataColumn.ColumnName == "Id") {
                dataRow[dataColumn.ColumnName] = rowIndex + 1;
            }
        }
        return dataRow;
    }

    /// <summary>
    /// Returns true when the file loads into a DataSet. It also returns true when loading fails
    /// only because a DataTable already belongs to the set, matching both the English and the
    /// Spanish message. Any other failure returns false.
    /// </summary>
    public bool IsReadableXml(string xmlPath) {
        try {
            DataSet dataSet = new DataSet();
            // The counter is reset on each call so that the renaming suffixes start at zero for
            // every file.
            this.relationCounter = 0;
            // Subscribing before ReadXml lets every relation added while the schema is inferred
            // get a unique name as it arrives.
            dataSet.Relations.CollectionChanged += this.RenameDuplicateRelation;
            dataSet.ReadXml(xmlPath);
            dataSet.Dispose();
            return true;
        }
        catch (Exception ex) {
            return ex.Message.ToString().ToLower().Contains("datatable already belongs to this dataset") || ex.Message.ToString().ToLower().Contains("intentando agregar una datatable que ya pertenece");
        }
    }
    /// <summary>
    /// Handles each change to the relation collection by appending the counter to the child table
    /// name and to the relation name, then incrementing the counter. Example: the first relation
    /// with child "Concepto" becomes "Concepto0", and the next gets suffix 1. The cast requires
    /// CollectionChangeEventArgs.
    /// </summary>
    private void RenameDuplicateRelation(object sender, EventArgs e) {
        DataRelation dataRelation = (DataRelation)((System.ComponentModel.CollectionChangeEventArgs)e).Element;
        dataRelation.ChildTable.TableName += this.relationCounter;
        dataRelation.RelationName += this.relationCounter;
        this.relationCounter++;
    }
    /// <summary>
    /// Returns the single process row for processId. On any failure it returns an empty table, so
    /// callers that read Rows[0] must be ready for an exception.
    /// </summary>
    private DataTable GetProcessTable() {
        DataTable result = new DataTable();
        try {
            return SqlHelper.ExecuteDatatable(
                string.Format("SELECT TOP 1 * FROM {0} WHERE intIDSATProcess = {1}", "dbo.T_SAT_Process", this.processId),
                this.GetConnectionString());
        }
        catch (Exception) {
            return result;
        }
    }
    /// <summary>
    /// Counts the process rows with this ID and returns true only when the count is zero or less. A
    /// failed query is not caught here.
    /// </summary>
    private bool IsProcessAvailable() {
        int num = (int)SqlHelper.ExecuteDatatable(
                string.Format("SELECT COUNT(*) FROM {0} WHERE intIDSATProcess = {1}", "dbo.T_SAT_Process", this.processId),
                this.GetConnectionString()).Rows[0][0];
        return num <= 0;
    }
}

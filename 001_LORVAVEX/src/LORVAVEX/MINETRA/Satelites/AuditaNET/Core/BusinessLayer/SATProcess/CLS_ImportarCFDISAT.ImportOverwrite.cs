/*
 * Imports SAT-downloaded CFDI XML files for one session and CFDI type into the audit tables,
 * working in batches until both the search and the download are marked finished. Each batch takes
 * rows from the session's download table, builds file paths from their UUIDs and parses each file
 * as a 3.3 or 3.2 comprobante. Each file is saved through Save2: once when it is an ordinary
 * invoice, and once per payment or payroll receipt otherwise. After each file the source is
 * deleted or moved to an errors folder, its status row is updated and a log entry is written. The
 * shared UtilImport object collects clients, suppliers, employees and products from the parsed XML
 * and imports them after each batch. Once a processed-file cap is reached, a new import is
 * launched and this run ends.
 */
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using CFDLib.Entities.Complementos.Nomina12;
using System;
using System.IO;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Loops over download batches until the status row says search and download are done and a
        /// fetch returns nothing. Per-file failures are caught inside the loop and recorded against
        /// that UUID. Any other failure ends the run and is stored in ErrorMssg, which the outer
        /// finally writes to the process status.
        /// </summary>
        private void ImportXMLSAT_Overwrite(CLS_SATProcess.CFDIType CFDIType)
        {
            try
            {
                //Clases Instancias
                bool IsMISATIX = GLOBAL.CONFIG.LicenseSerial.Contains("CUST-XX00-0000-000");
                CLS_AddendaNumOrden_Info objNumOrdenInfo = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info objValeDespensaInfo = new CLS_ValesDeDespensa_Info();
                string AddendaNOrden = string.Empty;
                // Log writer bound to the book connection string; the per-file finally block saves
                // one entry through it for every file tried.
                CLS_Bitacora_BAL objBitacoraSAT = new CLS_Bitacora_BAL
                {
                    ConnectionString = GLOBAL.CONFIG.CONN_STRING_BOOK
                };
                CLS_SATProcess_DAL objMainSATProcess = new CLS_SATProcess_DAL
                {
                    IsMISATIX = IsMISATIX
                }; CLS_BitacoraInfo objBitacora = new CLS_BitacoraInfo();
                CLS_gMaestraInfo objgMaestra = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL objgMaestraSAT = new CLS_gMaestraSAT_BAL();
                objgMaestraSAT.SetIsMisatix(IsMISATIX);
                CLS_gMaestraSAT_DAL objgMaestraSATDAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL objCompanyBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo objCompanyInfo = objCompanyBAL.GetCompaniaInfo();
                // Loaded here for the folder paths; it is reloaded at the start of each batch so
                // that settings changed between batches take effect.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                List<CLS_AgrupacionesInfo> AgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
                List<CLS_CompConInfo> CompanyList = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_ComConBAL().GetEntityObjects();
                CLS_EstadoDeCuentaCombustibleInfo objEstadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();

                //Inicializamos los caminos a las diferentes alternativas disponibles
                FacturasEmitidasDir = ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ? $@"{ExecutionPath}\{ConfGeneralInfo.FolderFacturasEmitidas}\{SesionId}\" : $@"{ConfGeneralInfo.FolderFacturasEmitidas}\{SesionId}\";
                FacturasRecibidasDir = ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ? $@"{ExecutionPath}\{ConfGeneralInfo.FolderFacturasRecibidas}\{SesionId}\" : $@"{ConfGeneralInfo.FolderFacturasRecibidas}\{SesionId}\";
                RetencionesEmitidasDir = ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas" ? $@"{ExecutionPath}\{ConfGeneralInfo.FolderRetencionesEmitidas}\{SesionId}\" : $@"{ConfGeneralInfo.FolderRetencionesEmitidas}\{SesionId}";
                RetencionesRecibidasDir = ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas" ? $@"{ExecutionPath}\{ConfGeneralInfo.FolderRetencionesRecibidas}\{SesionId}\" : $@"{ConfGeneralInfo.FolderRetencionesRecibidas}\{SesionId}\";

                //Directorios a utilizar y en donde guardar los CFDI
                DirectoryInfo paperLessDir = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo paperLessDir2 = new DirectoryInfo(FacturasRecibidasDir);
                // A CFDIType value of 0 reads from the emitted-invoices folder and any other value
                // reads from the received folder. The trailing backslash kept in FullName lets the
                // file path be built by plain concatenation further down.
                DirectoryInfo ActiveDir = (int)CFDIType == 0 ? paperLessDir : paperLessDir2;
                var dtStatus = CargarStatusProcesos();
                // Only the first status row is read, so the status table must hold at least one
                // row for this session or indexing throws into the outer catch.
                DataRow drStatus = dtStatus.Rows[0];
                AutoImmportClient = Convert.ToBoolean(drStatus["ImportClients"]);
                AutoImmportSupplier = Convert.ToBoolean(drStatus["ImportSuppliers"]);
                AutoImmportTrabajador = Convert.ToBoolean(drStatus["ImportEmployes"]);
                AutoImmportProduct = Convert.ToBoolean(drStatus["ImportProducts"]);
                AutoImportSupplierProduct = Convert.ToBoolean(drStatus["ImportSuplierProduct"]);
                AutoImportTrabajadorProduct = Convert.ToBoolean(drStatus["ImportEmployesProduct"]);
                TerminoDescargas = Convert.ToBoolean(drStatus["DownloadFinished"]);
                TerminoBusqueda = Convert.ToBoolean(drStatus["SearchFinished"]);
                // Read from the KeepFiles column; in the per-file finally block a successfully
                // imported file is deleted only while this value is false.
                bool DeleteFiles = Convert.ToBoolean(drStatus["KeepFiles"]);
                // The catalog importer gets the same import flags as the fields above; its flags
                // decide whether each parsed XML is handed to it.
                UtilImport = new CLS_UtilImport
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = objCompanyInfo,
                    ImportClient = Convert.ToBoolean(drStatus["ImportClients"]),
                    ImportProduct = Convert.ToBoolean(drStatus["ImportProducts"]),
                    ImportSupplier = Convert.ToBoolean(drStatus["ImportSuppliers"]),
                    ImportSupplierProduct = Convert.ToBoolean(drStatus["ImportSuplierProduct"]),
                    ImportEmployee = Convert.ToBoolean(drStatus["ImportEmployes"]),
                    ImportEmployeeConcept = Convert.ToBoolean(drStatus["ImportEmployesProduct"])
                };
                // Recreates the client, supplier, employee and product datasets before any file is
                // read.
                InicializarBooksAdicionales(objgMaestraSAT);
                List<string> XMLsOfflineSATList = new List<string>();
                List<string> esRetencion = new List<string>();
                List<string> XMLsValid = new List<string>();
                var CanceladoList = new List<string[]>();
                // Starting at 1 forces at least one fetch even when the status row already says
                // search and download have finished.
                int x = 1;
                // Keeps running while the search or the download is still active, or while the
                // last fetch returned rows. For example, with both flags true and a batch of 5
                // rows, one more pass runs; it ends after a pass whose fetch returns 0 rows.
                while (!(this.TerminoBusqueda && this.TerminoDescargas) || x > 0)
                {
                    List<string> ListaXML = new List<string>();
                    XMLsOfflineSATList = new List<string>();
                    CanceladoList = new List<string[]>();
                    // Esto es para procesar de 'xx' en 'xx' los registros
                    var dtSatNuevos = objMainSATProcess.GetDownloadedCFDIs(SesionId, (int)CFDIType, MaxFilesByBulk);
                    x = dtSatNuevos != null ? dtSatNuevos.Rows.Count : 0;

                    if (dtSatNuevos != null && dtSatNuevos.Rows.Count > 0)
                    {
                        foreach (DataRow drSatNuevos in dtSatNuevos.Rows)
                        {
                            // The path is "<ActiveDir><UUID>.xml". Cancelled rows are also
                            // gathered as {UUID, cancellation date}, with "" when the date is
                            // DBNull, so they can be applied after the batch.
                            ListaXML.Add($"{ActiveDir.FullName}{drSatNuevos["UUID"].ToString()}.xml");
                            if ((bool)drSatNuevos["Cancelled"])
                                CanceladoList.Add(new string[2] { drSatNuevos["UUID"].ToString(), drSatNuevos["DateCancellation"] == DBNull.Value ? "" : drSatNuevos["DateCancellation"].ToString() });
                        }
                    }

                    // Reloaded per batch; the XML reader, the combustible check and the errors
                    // folder below all use this fresh copy.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    foreach (var XmlFullPath in ListaXML)
                    {
                        // Counts every attempted file, failures included; the total is compared
                        // with MaxFilesForProcess after the batch.
                        ContFilesProcessed++; string ResultMssg = string.Empty; bool FileExists = true;

                        try
                        {
                            // Takes the text between the last backslash and the last dot, e.g.
                            // "...\<SesionId>\ABC-123.xml" gives "ABC-123". This value labels the
                            // status and log if parsing fails before the real UUID is read.
                            UUIDActivo = XmlFullPath.Substring(XmlFullPath.LastIndexOf("\\") + 1, XmlFullPath.LastIndexOf(".") - XmlFullPath.LastIndexOf("\\") - 1);
                            // A missing file clears FileExists, so the finally block skips the
                            // move or delete and only marks the UUID as failed with this message.
                            if (!File.Exists(XmlFullPath))
                            {
                                FileExists = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }
                            // Reset per file so the log never carries the previous file's data; a
                            // null objgMaestra makes the finally block log an empty XML with
                            // origin "Desconocido".
                            objBitacora = new CLS_BitacoraInfo();
                            objgMaestra = null;
                            CLS_IoXML_BAL objIoXML = new CLS_IoXML_BAL
                            {
                                FacturakInfo = objCompanyInfo,
                                GralConfig = ConfGeneralInfo,
                                AgrupacionesList = AgrupacionesList,
                                CompanyList = CompanyList
                            };
                            // Files that fail the reader's validity check skip all saving and go
                            // to the catch with "El archivo XML no es válido".
                            if (objIoXML.IsValid(XmlFullPath))
                            {
                                objgMaestra = new CLS_gMaestraInfo(); //Zalrevik-gMaestra
                                objgMaestra.XML = objIoXML.ReadTextFile(XmlFullPath);
                                // Builds the base comprobante from the raw XML first; the
                                // version-specific call below then completes it from the typed
                                // object.
                                CLS_gComprobanteInfo objgComprobante = CLS_IoXMLBAL.CreategComprobanteObject(null, objgMaestra, 0);
                                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante cfdiComprobante = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante();
                                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante _cfdiComprobante32 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                                // Only an exact "3.3" takes the 3.3 path; any other version string
                                // is loaded with the 3.2 model.
                                string version = objgMaestraSAT.GetVersionComprobante(objgMaestra.XML);
                                if (version == "3.3")
                                {
                                    // The 3.3 path loads the typed object and then fills gMaestra,
                                    // the ISH tax, local retentions and local transfers inside
                                    // objIoXML, in that order, before building the comprobante.
                                    // The tax and payment lists read later come from this state.
                                    cfdiComprobante = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(XmlFullPath);
                                    objgMaestra = objIoXML.GetXMLInfo3_3(objgMaestra, cfdiComprobante, objBitacora);
                                    objIoXML.SetImpuestoISH(ref objgMaestra, cfdiComprobante);
                                    objIoXML.SetRetencionesLocales33(cfdiComprobante);
                                    objIoXML.SetTrasladosLocales33(cfdiComprobante);
                                    objgComprobante = objIoXML.CreategComprobanteObject3_3(
                                        objgComprobante, cfdiComprobante, XmlFullPath);

                                    // Replaces the file-name UUID with the one read from the XML,
                                    // so the status update and log use the document's own UUID.
                                    UUIDActivo = objgMaestra.uuid;

                                    // Order-number addenda are read only for the licensed case;
                                    // otherwise objNumOrdenInfo stays as it was.
                                    if (IsMISATIX) objNumOrdenInfo = GetAddendanumOrden(objgMaestra, objNumOrdenInfo);
                                    objValeDespensaInfo = GetComplementoValesDeDespensa(objgMaestra);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        objEstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(objgMaestra);
                                        if (objEstadoDeCuentaCombustibleInfo == null)
                                        {
                                            // Flags the DAL that a combustible statement was
                                            // expected but not found; this method never sets it
                                            // back to false.
                                            objMainSATProcess.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }
                                else
                                {
                                    // The 3.2 path does the same work, except that no local
                                    // retentions are set.
                                    _cfdiComprobante32 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(XmlFullPath);
                                    objgMaestra = objIoXML.GetXMLInfo(objgMaestra, _cfdiComprobante32, objBitacora);
                                    objIoXML.SetImpuestoISH(ref objgMaestra, _cfdiComprobante32);
                                    objIoXML.SetTrasladosLocales32(_cfdiComprobante32);
                                    objgComprobante = CLS_IoXMLBAL.CreategComprobanteObject(
                                        objgComprobante, _cfdiComprobante32, XmlFullPath);

                                    UUIDActivo = objgMaestra.uuid;

                                    if (IsMISATIX) objNumOrdenInfo = GetAddendanumOrden(objgMaestra, objNumOrdenInfo);
                                    objValeDespensaInfo = GetComplementoValesDeDespensa(objgMaestra);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        objEstadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(objgMaestra);
                                        if (objEstadoDeCuentaCombustibleInfo == null)
                                        {
                                            objMainSATProcess.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }

                                // These lists come from objIoXML's state after the
                                // version-specific calls. Whether the payment list is empty picks
                                // the save branch below.
                                List<CLS_ImpuestosTrasladosInfo> objListITraslados = objIoXML.GetImpuestosTrasladados();
                                List<CLS_ImpuestosRetencionesInfo> objListIRetenciones = objIoXML.GetImpuestosRetenidos();
                                List<CLS_PagoSATInfo> objListPagos = objIoXML.GetPagos();
                                List<CLS_ComercioExteriorSATInfo> ListComercioExterior = objIoXML.GetComercioExteriorList();

                                // Resolves the physical header and detail table names for each
                                // logical table passed to Save2.
                                string tabla = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
                                string tabla2 = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
                                string tabla3 = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
                                string tabla4 = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
                                string tabla5 = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");
                                string tabla6 = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
                                string tabla7 = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                                string tabla8 = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                                string tabla9 = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
                                string tabla10 = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                                string tabla11 = gMaestraDAl.GetHeaderTableName("gRecibosSAT");
                                string tabla12 = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
                                string tabla13 = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                                string tabla14 = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                                string tabla15 = string.Empty;
                                // Stays empty unless the license check passed, matching
                                // objNumOrdenInfo only being read in that case.
                                if (IsMISATIX) tabla15 = gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");
                                string tabla16 = gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");
                                string tabla17 = gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");
                                string tabla18 = gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");

                                #region Dinamic Info
                                // Defaults passed to Save2 on every path; they are filled only
                                // when the document is a payroll receipt.
                                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante objComprobantev3_2 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                                NominaEntity objComprobanteNomina12Dinamic = new NominaEntity();
                                List<NominaEntity> objComprobanteNomina12DinamicList = new List<NominaEntity>();
                                CLS_ReciboSAT_BAL oReciboSAT_BAL = new CLS_ReciboSAT_BAL();
                                CFDLib.Entities.NominaEntity objComprobanteNominaDinamicOld = new CFDLib.Entities.NominaEntity();
                                List<CFDLib.Entities.NominaEntity> objComprobanteNominaDinamicListOld = new List<CFDLib.Entities.NominaEntity>();
                                #endregion


                                // Payroll handling runs only for documents whose Origen is
                                // "Recibos de Nómina".
                                if (objgMaestra.Origen == "Recibos de Nómina")
                                {
                                    if (version == "3.3")
                                    {
                                        #region version 3.3
                                        // The payroll builders take a 3.2 comprobante, so a 3.3
                                        // document is copied field by field into a 3.2 object. The
                                        // Complemento nodes are shared, not rebuilt.
                                        objComprobantev3_2.Complemento = new ComprobanteComplemento();
                                        objComprobantev3_2.Complemento.Any = cfdiComprobante.Complemento.Any;

                                        #region [Emisor]
                                        objComprobantev3_2.Emisor = new ComprobanteEmisor();
                                        objComprobantev3_2.Emisor.rfc = cfdiComprobante.Emisor.Rfc;
                                        objComprobantev3_2.Emisor.nombre = cfdiComprobante.Emisor.Nombre;
                                        #endregion [Emisor]

                                        #region [Receptor]
                                        objComprobantev3_2.Receptor = new ComprobanteReceptor();
                                        objComprobantev3_2.Receptor.rfc = cfdiComprobante.Receptor.Rfc;
                                        objComprobantev3_2.Receptor.nombre = cfdiComprobante.Receptor.Nombre;
                                        // The 3.3 receiver carries no address, so every address
                                        // field of the 3.2 copy is set to an empty string.
                                        objComprobantev3_2.Receptor.Domicilio = new t_Ubicacion();
                                        objComprobantev3_2.Receptor.Domicilio.calle = "";
                                        objComprobantev3_2.Receptor.Domicilio.noExterior = "";
                                        objComprobantev3_2.Receptor.Domicilio.noInterior = "";
                                        objComprobantev3_2.Receptor.Domicilio.referencia = "";
                                        objComprobantev3_2.Receptor.Domicilio.colonia = "";
                                        objComprobantev3_2.Receptor.Domicilio.localidad = "";
                                        objComprobantev3_2.Receptor.Domicilio.municipio = "";
                                        objComprobantev3_2.Receptor.Domicilio.estado = "";
                                        objComprobantev3_2.Receptor.Domicilio.pais = "";
                                        objComprobantev3_2.Receptor.Domicilio.codigoPostal = "";
                                        #endregion [Receptor]

                                        #region [Comprobante]
                                        objComprobantev3_2.serie = cfdiComprobante.Serie;
                                        objComprobantev3_2.folio = cfdiComprobante.Folio;
                                        objComprobantev3_2.Moneda = cfdiComprobante.Moneda;
                                        // TipoCambio is a string in the 3.2 model, so the 3.3
                                        // value is converted with ToString.
                                        objComprobantev3_2.TipoCambio = cfdiComprobante.TipoCambio.ToString();
                                        objComprobantev3_2.metodoDePago = cfdiComprobante.MetodoPago;
                                        objComprobantev3_2.condicionesDePago = cfdiComprobante.CondicionesDePago;
                                        objComprobantev3_2.formaDePago = cfdiComprobante.FormaPago;
                                        objComprobantev3_2.subTotal = cfdiComprobante.SubTotal;
                                        objComprobantev3_2.total = cfdiComprobante.Total;
                                        #endregion [Comprobante]

                                        #region [Conceptos]
                                        // One 3.2 concept per 3.3 concept; the unit field takes
                                        // the 3.3 ClaveUnidad. Indexing [0] below needs at least
                                        // one concept.
                                        objComprobantev3_2.Conceptos = new List<ComprobanteConcepto>();
                                        foreach (var conceptoV33 in cfdiComprobante.Conceptos)
                                        {
                                            ComprobanteConcepto tmpComprobanteConcepto = new ComprobanteConcepto();
                                            tmpComprobanteConcepto.cantidad = conceptoV33.Cantidad;
                                            tmpComprobanteConcepto.descripcion = conceptoV33.Descripcion;
                                            tmpComprobanteConcepto.importe = conceptoV33.Importe;
                                            tmpComprobanteConcepto.noIdentificacion = conceptoV33.NoIdentificacion;
                                            tmpComprobanteConcepto.unidad = conceptoV33.ClaveUnidad;
                                            tmpComprobanteConcepto.valorUnitario = conceptoV33.ValorUnitario;
                                            objComprobantev3_2.Conceptos.Add(tmpComprobanteConcepto);
                                        }
                                        objComprobantev3_2.Conceptos[0].descripcion = cfdiComprobante.Conceptos[0].Descripcion;
                                        #endregion [Conceptos]
                                        #endregion
                                    }
                                    else
                                    {
                                        // A 3.2 document is already in the form the payroll
                                        // builders take, so it is used directly.
                                        objComprobantev3_2 = _cfdiComprobante32;
                                    }

                                    //Obtener la version de nomina
                                    DataSet ds = new DataSet();
                                    // ReadXml flattens the XML into tables named after elements;
                                    // the "Nomina" table's Version column tells which payroll
                                    // model applies.
                                    ds.ReadXml(XmlFullPath);
                                    List<CLS_BookDataset> ListDatasest = new List<CLS_BookDataset>();

                                    var XMLNominaVersion = string.Empty;
                                    if (ds != null)
                                    {
                                        if (ds.Tables.Contains("Nomina") && ds.Tables["Nomina"].Rows.Count > 0)
                                        {
                                            if (ds.Tables["Nomina"].Columns.Contains("Version"))
                                            {
                                                // Version "1.2" builds 1.2 payroll entities from the
                                                // DataSet. Any other value builds the older entities
                                                // from the file path. Without a Version column
                                                // neither list is filled and the document is saved
                                                // as ordinary.
                                                if (ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                                {
                                                    XMLNominaVersion = "1.2";
                                                    objComprobanteNomina12DinamicList = oReciboSAT_BAL.CreateNomina12Object3_3_List(ds, objComprobantev3_2);
                                                }
                                                else
                                                {
                                                    XMLNominaVersion = "1.1";
                                                    objComprobanteNominaDinamicListOld = oReciboSAT_BAL.CreateNominaObject_List(XmlFullPath, objComprobantev3_2);
                                                }
                                            }
                                        }
                                    }
                                }

                                // Passed by ref to every Save2 call for this file, so Save2 can
                                // carry a payment count from one call to the next.
                                int XmlPagoCount = 0;

                                #region No es pago'
                                // With no payments and no payroll receipts, the document is saved
                                // once with its addenda, food vouchers and combustible statement.
                                if (objListPagos.Count == 0 && objComprobanteNomina12DinamicList.Count == 0 && objComprobanteNominaDinamicListOld.Count == 0)
                                {
                                    string Excepcion = objgMaestraSATDAL.Save2(objgMaestra, objgComprobante, objListITraslados, objListIRetenciones,
                                        "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", tabla3, tabla4, tabla5, tabla6, tabla7, tabla8, tabla9,
                                        tabla10, ref XmlPagoCount, objListPagos, objComprobanteNomina12DinamicList, tabla11, objComprobantev3_2,
                                        objComprobanteNominaDinamicOld, ListComercioExterior, tabla12, tabla13, tabla14, objNumOrdenInfo, tabla15, objValeDespensaInfo, tabla16, tabla17, objEstadoDeCuentaCombustibleInfo, tabla18);
                                    // Save2 reports failure by returning text; throwing it sends
                                    // the file to the per-file catch, which marks it failed and
                                    // moves it.
                                    if (!string.IsNullOrEmpty(Excepcion)) throw new Exception(Excepcion);
                                }
                                #endregion No es pago'
                                else
                                {
                                    #region SI es pago'
                                    // The original UUID is kept so the suffixed UUIDs below are
                                    // all built from it.
                                    string uuid = objgMaestra.uuid;
                                    if (objListPagos.Count > 0)
                                    {
                                        // Each payment is saved with its own Save2 call. From the
                                        // second one on, the UUID gets a "-i" suffix, e.g. 3
                                        // payments on "ABC" give "ABC", "ABC-1", "ABC-2", keeping
                                        // the keys distinct.
                                        for (int i = 0; i < objListPagos.Count; i++)
                                        {
                                            List<CLS_PagoSATInfo> objPagoSAT = new List<CLS_PagoSATInfo>
                                        {
                                            objListPagos[i]
                                        };
                                            if (i > 0)
                                            {
                                                objgMaestra.uuid = $"{uuid}-{i}";
                                                objgComprobante.UUID = $"{uuid}-{i}";
                                            }

                                            // Payment saves pass null or "" for the order-number
                                            // addenda, food vouchers and combustible statement, so
                                            // those are written only on the ordinary path.
                                            string Excepcion = objgMaestraSATDAL.Save2(objgMaestra, objgComprobante, objListITraslados, objListIRetenciones,
                                            "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", tabla3, tabla4, tabla5, tabla6, tabla7, tabla8,
                                            tabla9, tabla10, ref XmlPagoCount, objPagoSAT, objComprobanteNomina12DinamicList, tabla11, objComprobantev3_2,
                                            objComprobanteNominaDinamicOld, ListComercioExterior, tabla12, tabla13, tabla14, null, "", null, "", "", null, "");
                                            if (!string.IsNullOrEmpty(Excepcion)) throw new Exception(Excepcion);

                                        }
                                    }

                                    // Payroll 1.2 receipts are split the same way, one Save2 call
                                    // per receipt with the same UUID suffixing.
                                    if (objComprobanteNomina12DinamicList.Count > 0)
                                    {
                                        for (int i = 0; i < objComprobanteNomina12DinamicList.Count; i++)
                                        {
                                            List<NominaEntity> objPagoNomina = new List<NominaEntity>
                                        {
                                            objComprobanteNomina12DinamicList[i]
                                        };
                                            if (i > 0)
                                            {
                                                objgMaestra.uuid = $"{uuid}-{i}";
                                                objgComprobante.UUID = $"{uuid}-{i}";
                                            }

                                            string Excepcion = objgMaestraSATDAL.Save2(objgMaestra, objgComprobante, objListITraslados, objListIRetenciones,
                                            "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", tabla3, tabla4, tabla5, tabla6, tabla7, tabla8,
                                            tabla9, tabla10, ref XmlPagoCount, objListPagos, objPagoNomina, tabla11, objComprobantev3_2,
                                            objComprobanteNominaDinamicOld, ListComercioExterior, tabla12, tabla13, tabla14, null, "", null, "", "", null, "");
                                            if (!string.IsNullOrEmpty(Excepcion)) throw new Exception(Excepcion);

                                        }
                                    }

                                    // Older payroll receipts are saved one per call by passing
                                    // element i. The 1.2 list passed alongside is empty on this
                                    // path.
                                    if (objComprobanteNominaDinamicListOld.Count > 0)
                                    {
                                        for (int i = 0; i < objComprobanteNominaDinamicListOld.Count; i++)
                                        {
                                            if (i > 0)
                                            {
                                                objgMaestra.uuid = $"{uuid}-{i}";
                                                objgComprobante.UUID = $"{uuid}-{i}";
                                            }

                                            string Excepcion = objgMaestraSATDAL.Save2(objgMaestra, objgComprobante, objListITraslados, objListIRetenciones,
                                            "Aud_ImpuestosTraslados", "Aud_ImpuestosRetenciones", tabla3, tabla4, tabla5, tabla6, tabla7, tabla8,
                                            tabla9, tabla10, ref XmlPagoCount, objListPagos, objComprobanteNomina12DinamicList, tabla11, objComprobantev3_2,
                                            objComprobanteNominaDinamicListOld[i], ListComercioExterior, tabla12, tabla13, tabla14, null, "", null, "", "", null, "");
                                            if (!string.IsNullOrEmpty(Excepcion)) throw new Exception(Excepcion);

                                        }
                                    }

                                    #endregion SI es pago'
                                }


                                //gMaestra
                                if (!string.IsNullOrEmpty(objgMaestra.XML) &&
                                    (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier ||
                                     UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept))
                                    UtilImport.ReadXML(objgMaestra.XML, 0); //gMaestraGLOB  
                            }
                            else
                                throw new Exception("El archivo XML no es válido");
                        }
                        catch (Exception error)
                        {
                            // The failure text is cut to 100 characters, with "...", and escaped
                            // for SQL before being stored in the status and the log.
                            ResultMssg = LORVAVEX.PROCNASA.Funciones.sqlEscape(LORVAVEX.PROCNASA.Funciones.StringLimit(error.Message, 100, "..."));
                        }
                        finally
                        {


                            // Runs for every file, success or failure, so each attempted UUID gets
                            // a status update and a log entry.
                            if (FileExists)
                            {
                                // The errors folder sits under the emitted-invoices folder for
                                // both CFDI types.
                                string dirErrorsFiles = $@"{ConfGeneralInfo.FolderFacturasEmitidas}\ERRORES_IMPORTAR\";
                                if (!Directory.Exists(dirErrorsFiles)) Directory.CreateDirectory(dirErrorsFiles);
                                string newFullName = Path.Combine(dirErrorsFiles, $"{UUIDActivo}.xml");
                                // Removes an earlier failed copy of the same UUID so File.Move,
                                // which will not overwrite, can succeed.
                                if (File.Exists(newFullName)) File.Delete(newFullName);

                                // On success the source is deleted only when DeleteFiles is false;
                                // otherwise it stays in the session folder.
                                if (string.IsNullOrEmpty(ResultMssg))
                                {
                                    if (!DeleteFiles)
                                        if (File.Exists(XmlFullPath))
                                            File.Delete(XmlFullPath);
                                }
                                else
                                {
                                    // On failure the source is moved into the errors folder under
                                    // its UUID name.
                                    if (File.Exists(XmlFullPath)) File.Move(XmlFullPath, newFullName);
                                }

                                // Appends the errors-folder path so the stored message shows where
                                // the failed file now is.
                                if (!string.IsNullOrEmpty(ResultMssg))
                                    ResultMssg = $"{ResultMssg} [{newFullName}]";


                                // Marks the UUID as imported with "OK" or as failed with the
                                // message; the UUID taken from the XML is used when parsing got
                                // that far.
                                if (!string.IsNullOrEmpty(ResultMssg))
                                    UpdateSATProcessCFDI(false, ResultMssg, UUIDActivo);
                                else UpdateSATProcessCFDI(true, "OK", UUIDActivo);
                            }
                            else
                            {
                                // The file never existed, so nothing is moved and the UUID is
                                // marked failed with the download error.
                                UpdateSATProcessCFDI(false, ResultMssg, UUIDActivo);
                            }
                            // Builds the log entry: "OK" or the error, the UUID file name and the
                            // full source path, even when the file was moved.
                            objBitacora = new CLS_BitacoraInfo
                            {
                                Message = string.IsNullOrEmpty(ResultMssg) ? "OK" : ResultMssg,
                                Evento = "Importación",
                                FileName = $"{UUIDActivo}.xml",
                                FullFileName = XmlFullPath,
                                FechaImportacion = DateTime.Now
                            };
                            // objgMaestra is null when the file was missing or invalid, in which
                            // case an empty XML and origin "Desconocido" are logged.
                            if (objgMaestra != null)
                            {
                                objBitacora.XML = string.IsNullOrEmpty(objgMaestra.XML) ? "" : objgMaestra.XML;
                                objBitacora.Origen = string.IsNullOrEmpty(objgMaestra.Origen) ? "Desconocido" : objgMaestra.Origen;
                            }
                            else
                            {
                                objBitacora.XML = "";
                                objBitacora.Origen = "Desconocido";
                            }

                            objBitacora.FechaDeEvento = DateTime.Now;
                            // Records the current user's login and saves the entry through the log
                            // writer made at the start.
                            objBitacora.Usuario = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login; objBitacoraSAT.Save(objBitacora);
                        }

                    }
                    // Runs the catalog import for the whole batch, after every file's XML has been
                    // read into UtilImport.
                    UtilImport.ImportData();

                    // Cancellations gathered from this batch's rows are applied only after the
                    // batch's documents were saved.
                    if (CanceladoList.Count > 0) UpdatagMaestraCancelado(CanceladoList);
                    // For received CFDIs, the session's cancelled comprobantes are also read and
                    // saved through Save4 after each batch.
                    if (CFDIType == CLS_SATProcess.CFDIType.Received) objgMaestraSATDAL.Save4(objgMaestraSATDAL.GetComprobanteCancelado(SesionId));

                    // Once the run has handled MaxFilesForProcess files, a new import of the same
                    // type is launched for this session. This run then stops by throwing
                    // MssgProcessNew, which the outer finally recognises.
                    if (ContFilesProcessed >= MaxFilesForProcess)
                    {
                        CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info { Id = SesionId };
                        if (CFDIType == CLS_SATProcess.CFDIType.Invoice) CLS_SATProcess.LaunchImport();
                        if (CFDIType == CLS_SATProcess.CFDIType.Received) CLS_SATProcess.LaunchImportReceived();
                        throw new Exception(MssgProcessNew);
                    }

                    // Status flags are re-read after each batch so the loop condition sees whether
                    // search and download have finished meanwhile.
                    var dtStatus2 = CargarStatusProcesos(); TerminoDescargas = Convert.ToBoolean(dtStatus2.Rows[0]["DownloadFinished"]);
                    TerminoBusqueda = Convert.ToBoolean(dtStatus2.Rows[0]["SearchFinished"]);
                    // An empty batch waits 10 seconds before polling again, so waiting on a
                    // running download does not spin.
                    if (x == 0)
                        System.Threading.Thread.Sleep(10000);
                }
            }
            catch (Exception ex)
            {
                // Errors that escape the per-file handling end the run; the method name is
                // prefixed and the text is SQL-escaped.
                ErrorMssg = LORVAVEX.PROCNASA.Funciones.sqlEscape($"ImportXMLSAT_Overwrite:{ex.Message}");
            }
            finally
            {
                // A run ended by the hand-off message skips the status update and log message,
                // leaving them to the newly launched import.
                if (!ErrorMssg.Contains(MssgProcessNew))
                {
                    UpdateImportSATProcess(SesionId, (int)CFDIType, ErrorMssg);
                    if (!string.IsNullOrEmpty(ErrorMssg)) CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                }
            }
        }
        #region Utilidades


        /// <summary>
        /// Recreates the six datasets for clients, suppliers, employees, products, supplier
        /// products and employee products, each on the BAL's connection string.
        /// </summary>
        private void InicializarBooksAdicionales(CLS_gMaestraSAT_BAL gMaestraBALBooks)
        {
            // The filter "1 > 2" is never true, so no stored rows are matched.
            ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            // Suppliers are built on the same "eClient" book as clients.
            SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            TrabajadorDataset = new CLS_BookDataset("eEmployee", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gMaestraBALBooks.ConnectionString);
            TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gMaestraBALBooks.ConnectionString);
        }
        /// <summary>
        /// Builds a copy of row i of dt, leaving out the XmlSAT column and setting NUM_DOC to the
        /// 1-based position, e.g. i = 0 gives NUM_DOC 1.
        /// </summary>
        private DataRow AddGenericRow(DataTable dt, int i)
        {
            DataRow drCompany = dt.NewRow();
            foreach (DataColumn dc in dt.Columns)
            {
                if (dc.ColumnName != "XmlSAT")
                {
                    // Every column except XmlSAT is copied; XmlSAT stays at the new row's default.
                    drCompany[dc.ColumnName] = dt.Rows[i][dc.ColumnName];
                }
                if (dc.ColumnName == "NUM_DOC")
                    drCompany[dc.ColumnName] = i + 1;
            }
            // The row is created from dt but not added to it; the caller must add it.
            return drCompany;
        }

        /// <summary>
        /// Reports whether an XML file loads into a DataSet, with duplicate-name relation conflicts
        /// avoided by renaming and two known load errors accepted as valid.
        /// </summary>
        public Boolean IsXmlValid(String XmlFullPath)
        {
            try
            {
                DataSet ds = new DataSet();
                // Make the column names unique
                DataSetCounter = 0;
                // Each relation added during ReadXml triggers the handler, which gives its child
                // table and relation a numbered name; DataSetCounter is reset first so numbering
                // starts at 0.
                ds.Relations.CollectionChanged += Relations_CollectionChanged;

                // Returning true means the whole file parsed; the DataSet is only used for this
                // check and is discarded.
                ds.ReadXml(XmlFullPath);
                ds.Dispose();

                return true;
            }
            catch (Exception ex)
            {
                // Failures whose message mentions "cannot add a column named" or
                // "informacionaduanera" still count as valid; comparison is case-insensitive
                // through ToLower.
                if (ex.Message.ToString().ToLower().Contains("cannot add a column named"))
                    return true;

                if (ex.Message.ToString().ToLower().Contains("informacionaduanera"))
                    return true;

                // Any other load failure makes the file invalid.
                return false;
            }
        }

        /// <summary>
        /// Appends the shared counter to the new relation's child table and relation name, then
        /// increments it. E.g. the first relation to child "Concepto" renames it "Concepto0", and
        /// the next relation gets suffix 1.
        /// </summary>
        void Relations_CollectionChanged(object sender, System.ComponentModel.CollectionChangeEventArgs e)
        {
            System.ComponentModel.CollectionChangeEventArgs cs = e;
            DataRelation dr = (DataRelation)cs.Element;
            dr.ChildTable.TableName = dr.ChildTable.TableName + DataSetCounter.ToString();
            dr.RelationName = dr.RelationName + DataSetCounter.ToString();
            // Incremented after use, so the suffixes follow the order in which ReadXml adds
            // relations.
            DataSetCounter++;


        }



        #endregion
    }
}

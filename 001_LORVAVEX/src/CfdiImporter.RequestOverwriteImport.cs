/*
 * Imports every XML invoice file in the request's folder into the book database, then writes the
 * catalog data gathered along the way. Files are split into batches of up to 2000. Each file is
 * checked, parsed with the 3.3 or the 3.2 model depending on the version read from its text, and
 * saved through Save2, either once or once per payment or payroll entry. Each file is then
 * deleted, kept, or moved to an ERRORES subfolder, and its outcome is recorded in the result table
 * through UpsertRow and in the event log. AddInvoiceRow2 fills the summary table that UpsertRow
 * updates. ExtractNumOrden pulls an order number from the invoice XML. The method returns an empty
 * string on success or the message of any exception raised outside the per-file handling.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using CFDLib.Entities.Complementos.Nomina12;
using static LORVAVEX.PROCNASA.GLOBAL;
using Cfdi32 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using Cfdi33 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

internal sealed partial class CfdiImporter
{
    /// <summary>
    /// Metodo que realiza la operacion de importar.
    /// </summary>
    private string ImportRequestOverwrite()
    {
        // Stays empty on success. Per-file failures are caught inside the loop, so only setup,
        // folder enumeration or the final ImportData call can leave a message here.
        string result = string.Empty;
        try
        {
            // Set when the license serial contains a fixed substring. It switches satProcess_DAL
            // and gMaestra_BAL into that mode, makes the run resolve one extra table name, and
            // turns on order-number extraction for every file.
            bool isMisatix = CONFIG.LicenseSerial.Contains("AXO29K-L74T2-0AMMXG4-6AAN3S-GO");

            // These three objects are declared once for the whole run. ExtractNumOrden refills the
            // same conceptsExtra object for each file, and a null return from it is replaced by a
            // fresh object on the next call. valeDespensa is reassigned for every parsed file.
            CLS_AddendaNumOrden_Info conceptsExtra = new CLS_AddendaNumOrden_Info();
            CLS_ValesDeDespensa_Info valeDespensa = new CLS_ValesDeDespensa_Info();
            CLS_EstadoDeCuentaCombustibleInfo edoCte = new CLS_EstadoDeCuentaCombustibleInfo();

            SetStepMessage("Inicializando configuraciones");
            // This log writer is shared by all files; the finally block of each file saves one
            // entry through it.
            CLS_Bitacora_BAL bitacora = new CLS_Bitacora_BAL();
            bitacora.ConnectionString = CONFIG.CONN_STRING_BOOK;

            CLS_SATProcess_DAL satProcess_DAL = new CLS_SATProcess_DAL();
            satProcess_DAL.IsMISATIX = isMisatix;

            CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
            CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
            CLS_gMaestraSAT_BAL gMaestra_BAL = new CLS_gMaestraSAT_BAL();
            gMaestra_BAL.SetIsMisatix(isMisatix);
            CLS_gMaestraSAT_DAL maestra = new CLS_gMaestraSAT_DAL();
            CLS_CompaniaBAL compania_BAL = new CLS_CompaniaBAL();
            // Company data is read once and given both to utilImport and to the parser built for
            // each file.
            CLS_CompaniaInfo compInfo = compania_BAL.GetCompaniaInfo();

            // Loaded once here and reloaded at the start of every batch, so each batch parses with
            // the configuration current at that moment.
            generalConfig = generalConfigBal.GetGeneralConfigInfo();

            // Groupings and company lists are loaded once and handed to every per-file parser
            // without being reloaded.
            List<CLS_AgrupacionesInfo> listGroup = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
            List<CLS_CompConInfo> comConVList = new CLS_ComConBAL().GetEntityObjects();

            // The request flags are copied into fields here and also into utilImport below.
            // utilImport's copy is the one that decides whether the catalog pass runs for a file.
            importClient = GetRequestInfo().ImportClients;
            importSupplier = GetRequestInfo().ImportSuppliers;
            importEmployee = GetRequestInfo().ImportEmployes;
            importProduct = GetRequestInfo().ImportProducts;
            importSupplierProduct = GetRequestInfo().ImportSuplierProduct;
            importEmployeeConcept = GetRequestInfo().ImportEmployesProduct;
            // Decides whether files that import without error are deleted from the folder or left
            // in place.
            var keepFiles = GetRequestInfo().KeepFiles;

            // utilImport gathers catalog data from each successful file through ReadXML and writes
            // all of it only when ImportData runs after every batch.
            utilImport = new CLS_UtilImport()
            {
                CallBack = new LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack(),

                CompanyInfo = compInfo,
                ImportClient = GetRequestInfo().ImportClients,
                ImportProduct = GetRequestInfo().ImportProducts,
                ImportSupplier = GetRequestInfo().ImportSuppliers,
                ImportSupplierProduct = GetRequestInfo().ImportSuplierProduct,
                ImportEmployee = GetRequestInfo().ImportEmployes,
                ImportEmployeeConcept = GetRequestInfo().ImportEmployesProduct,
            };

            masterData.GetHeaderTableName(StringLookup.wk(996417701));
            masterData.GetHeaderTableName(StringLookup.wk(996419517));

            // Table names are resolved once per run and passed to every Save2 call. cfdiCXPTable
            // is the detail table of the same key used for cfdiTable.
            string cfdiTable = masterData.GetHeaderTableName(StringLookup.wk(996428319));
            string cfdiCXPTable = masterData.GetDetailTableName(StringLookup.wk(996428319));
            string cfdiAutofactura = masterData.GetHeaderTableName(StringLookup.wk(996428768));
            string cfdiMateriales = masterData.GetHeaderTableName(StringLookup.wk(996428673));
            string cfdiTraza = masterData.GetHeaderTableName(StringLookup.wk(996428630));
            string cfdiImpuestos = masterData.GetHeaderTableName(StringLookup.wk(996428658));
            string cfdiCambio = masterData.GetHeaderTableName(StringLookup.wk(996428558));
            string cfdiNIFs = masterData.GetHeaderTableName(StringLookup.wk(996423436));
            string cfdiFiscales = masterData.GetHeaderTableName(StringLookup.wk(996423834));
            string cfdiReembolso = masterData.GetHeaderTableName(StringLookup.wk(996423808));
            string cfdiPagoDiferido = masterData.GetHeaderTableName(StringLookup.wk(996456362));
            string cfdiTable_TEMP = masterData.GetHeaderTableName(StringLookup.wk(996498646));

            // Stays empty unless isMisatix is set, and is only passed to the single-save path.
            string NameTableCE2_0 = string.Empty;
            if (isMisatix)
                NameTableCE2_0 = masterData.GetHeaderTableName(StringLookup.wk(996426103));

            string cfdiEstados = masterData.GetHeaderTableName(StringLookup.wk(996416179));
            string cfdiEstadosDetalle = masterData.GetDetailTableName(StringLookup.wk(996416179));
            masterData.GetHeaderTableName(StringLookup.wk(996498683));

            SetStepMessage(StringLookup.wk(996486514));
            //Buscar todos los archivos del directorio a importar, devolver la cantidad
            DirectoryInfo di = new DirectoryInfo(GetXmlFolder());
            // The count from this first listing closes the last batch and scales the progress bar;
            // the loop below lists the folder a second time.
            int fileCount = di.GetFiles("*.xml").Count();

            //Dividir los archivos en grupos de 2000 archivos o menores, a procesar.
            List<List<string>> MultiFiles = new List<List<string>>();
            List<string> FilesList = new List<string>();
            int count = 0;
            int filesListed = 0;
            int filesProcessed = 0;

            // Files are grouped into batches. With 4500 files the batches hold 2000, 2000 and 500,
            // and the last one closes because filesListed reaches fileCount. With exactly 4000
            // both conditions hold on the last file, so no empty batch is added.
            foreach (var item in di.GetFiles("*.xml"))
            {
                FilesList.Add(item.FullName);
                filesListed++;
                count++;

                if (count == 2000 || filesListed == fileCount)
                {
                    MultiFiles.Add(FilesList);
                    FilesList = new List<string>();
                    count = 0;
                }

            }

            //Calcular el porcentaje de avance.
            progressStep = 100d / (fileCount > 0 ? fileCount : 1d);
            // Starting point against which AdvanceProgress accumulates.
            reportedProgress = GetProgress();

            //Recorrer los grupos
            foreach (List<string> files in MultiFiles)
            {
                // Book datasets are re-initialised at the start of every batch, before any of its
                // files are parsed.
                InitializeBookDatasets(gMaestra_BAL);

                //Recorrer la lista de archivos a procesar.
                SetStepMessage("Leyendo lista de archivos");

                generalConfig = generalConfigBal.GetGeneralConfigInfo();

                foreach (string itemFile in files)
                {
                    // Counts across all batches, so the status message shows the position within
                    // the whole run rather than within the batch.
                    filesProcessed++;
                    string error = string.Empty;
                    // True means the finally block deletes, keeps or moves the file. It is set to
                    // false only when the file has disappeared, so nothing is moved for it.
                    bool wasMoved = true;
                    // Filled by Save2 through ref. The value left by the last save is stored as
                    // IdgMaestra in the log entry.
                    int tipoMovimiento = 0;
                    try
                    {
                        // Takes the text between the last backslash and the last dot, so
                        // "C:\in\ABC.xml" gives "ABC". This name stands in as the UUID until
                        // parsing supplies the real one.
                        currentFileName = itemFile.Substring(itemFile.LastIndexOf("\\") + 1, itemFile.LastIndexOf(".") - itemFile.LastIndexOf("\\") - 1);
                        currentUuid = currentFileName;
                        // A file removed since the folder was listed is reported as a failure
                        // without touching the ERRORES folder.
                        if (!File.Exists(itemFile))
                        {
                            wasMoved = false;
                            throw new Exception("El archivo no existe.");
                        }
                        // Inicializar variables
                        SetFileMessage(string.Format("Procesando Archivo de {0} ({1} de {2})", currentFileName.ToUpper(), filesProcessed, fileCount));
                        AdvanceProgress();

                        // Reset for every file. gMaestraInfo set to null lets the finally block
                        // tell whether parsing got as far as creating it.
                        bitacoraInfo = new CLS_BitacoraInfo();
                        gMaestraInfo = null;

                        // A fresh parser for each file, so the tax, payment and foreign-trade
                        // lists read back from it after parsing come from this file only.
                        CLS_IoXML_BAL IoXML_BAL = new CLS_IoXML_BAL()
                        {
                            FacturakInfo = compInfo,
                            GralConfig = generalConfig,
                            AgrupacionesList = listGroup,
                            CompanyList = comConVList,
                        };

                        // Invalid files throw below and end up moved to ERRORES with that message.
                        if (IoXML_BAL.IsValid(itemFile))
                        {
                            gMaestraInfo = new CLS_gMaestraInfo();
                            // The raw text is kept on gMaestraInfo. The version check and the
                            // catalog pass read it, and split saves clear and restore it.
                            gMaestraInfo.XML = IoXML_BAL.ReadTextFile(itemFile, null);
                            // A base object built from gMaestraInfo; each version branch replaces
                            // it with a version-specific one.
                            CLS_gComprobanteInfo gc_info = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraInfo, 0);

                            //Obtener detalles del XML (Comprobantes                
                            Cfdi33.Comprobante xml_3_3 = new Cfdi33.Comprobante();
                            Cfdi32.Comprobante xml_3_2 = new Cfdi32.Comprobante();

                            // Only the exact string "3.3" takes the 3.3 branch. Any other version
                            // string is loaded with the 3.2 model.
                            var version = gMaestra_BAL.GetVersionComprobante(gMaestraInfo.XML);

                            if (version == "3.3")
                            {
                                xml_3_3 = Cfdi33.Comprobante.LoadFromFile(itemFile);
                                // Fills gMaestraInfo from the 3.3 model, including the uuid used
                                // for saving and reporting.
                                gMaestraInfo = IoXML_BAL.GetXMLInfo3_3(gMaestraInfo, xml_3_3, bitacoraInfo);
                                // Local retentions and transfers are loaded into the parser's
                                // state here, before the tax lists are read from it after the
                                // branch.
                                IoXML_BAL.SetRetencionesLocales33(xml_3_3);

                                IoXML_BAL.SetImpuestoISH(ref gMaestraInfo, xml_3_3);
                                IoXML_BAL.SetTrasladosLocales33(xml_3_3);
                                gc_info = IoXML_BAL.CreategComprobanteObject3_3(gc_info, xml_3_3, itemFile);
                                // From here on the result table and log rows are keyed by the
                                // invoice UUID instead of the file name.
                                currentUuid = gMaestraInfo.uuid;
                                if (isMisatix)
                                {
                                    conceptsExtra = ExtractNumOrden(gMaestraInfo, conceptsExtra ?? new CLS_AddendaNumOrden_Info());
                                }

                                valeDespensa = ParseVoucher(gMaestraInfo);

                                // When fuel statements are enabled and none can be parsed, the
                                // flag is set on satProcess_DAL. Nothing in this method clears it
                                // again during the run.
                                if (generalConfig.EstadoDeCuentaCombustible)
                                {
                                    if (ParseFuelStatement(gMaestraInfo) == null)
                                        satProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                }
                            }
                            else
                            {
                                //Obtener detalles del XML (Comprobantes                
                                xml_3_2 = Cfdi32.Comprobante.LoadFromFile(itemFile);
                                // Same sequence as the 3.3 branch, using the 3.2 model and its own
                                // tax setters.
                                gMaestraInfo = IoXML_BAL.GetXMLInfo(gMaestraInfo, xml_3_2, bitacoraInfo);

                                IoXML_BAL.SetImpuestoISH(ref gMaestraInfo, xml_3_2);
                                IoXML_BAL.SetTrasladosLocales32(xml_3_2);

                                gc_info = CLS_IoXMLBAL.CreategComprobanteObject(gc_info, xml_3_2, itemFile);
                                currentUuid = gMaestraInfo.uuid;
                                if (isMisatix)
                                {
                                    conceptsExtra = ExtractNumOrden(gMaestraInfo, conceptsExtra ?? new CLS_AddendaNumOrden_Info());
                                }

                                valeDespensa = ParseVoucher(gMaestraInfo);

                                if (generalConfig.EstadoDeCuentaCombustible)
                                {
                                    if (ParseFuelStatement(gMaestraInfo) == null)
                                        satProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                }
                            }

                            // The summary row is added before saving, so a later save failure
                            // still leaves a row, which UpsertRow then marks with the error. A
                            // UUID already present in the table makes this call throw, and the
                            // file goes to ERRORES.
                            AddInvoiceRow2(gMaestraInfo);

                            //Obtener Datos de traslados
                            List<CLS_ImpuestosTrasladosInfo> arrTraslado = IoXML_BAL.GetImpuestosTrasladados();

                            //Obtener Datos de retnidos
                            List<CLS_ImpuestosRetencionesInfo> arrRetencionInfo = IoXML_BAL.GetImpuestosRetenidos();

                            //Obtener Pagos
                            List<CLS_PagoSATInfo> pagsatList = IoXML_BAL.GetPagos();

                            //Obtener datos del Comercio Exterior
                            List<CLS_ComercioExteriorSATInfo> complemCE = IoXML_BAL.GetComercioExteriorList();

                            #region Complemento de Nomina
                            CLS_ReciboSAT_BAL recibo_bal = new CLS_ReciboSAT_BAL();

                            // The payroll builders take a 3.2-shaped document, so for 3.3 payroll
                            // files one is assembled from the 3.3 fields below; for other versions
                            // the parsed 3.2 document is used as is.
                            Cfdi32.Comprobante XMLOriginal = new Cfdi32.Comprobante();

                            NominaEntity _nomina33 = new NominaEntity();

                            //Inicialiozar los objetos maestros de Nomina 
                            List<NominaEntity> Nomina12List = new List<NominaEntity>();
                            CFDLib.Entities.NominaEntity _nomina12 = new CFDLib.Entities.NominaEntity();

                            List<CFDLib.Entities.NominaEntity> nominaList = new List<CFDLib.Entities.NominaEntity>();

                            //Solo si es un XML de tipo Nómina, llenar la lista respectiva.
                            if (gMaestraInfo.Origen == "N")
                            {

                                if (version == "3.3")
                                {
                                    // Complement nodes, parties and amounts are copied across. The
                                    // receiver address is filled with empty strings because the
                                    // 3.3 model read here supplies none.
                                    XMLOriginal.Complemento = new Cfdi32.ComprobanteComplemento();
                                    XMLOriginal.Complemento.Any = xml_3_3.Complemento.Any;
                                    XMLOriginal.Emisor = new Cfdi32.ComprobanteEmisor();
                                    XMLOriginal.Emisor.rfc = xml_3_3.Emisor.Rfc;
                                    XMLOriginal.Emisor.nombre = xml_3_3.Emisor.Nombre;
                                    XMLOriginal.Receptor = new Cfdi32.ComprobanteReceptor();
                                    XMLOriginal.Receptor.rfc = xml_3_3.Receptor.Rfc;
                                    XMLOriginal.Receptor.nombre = xml_3_3.Receptor.Nombre;
                                    XMLOriginal.Receptor.Domicilio = new Cfdi32.t_Ubicacion();
                                    XMLOriginal.Receptor.Domicilio.calle = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.noExterior = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.noInterior = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.referencia = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.colonia = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.localidad = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.municipio = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.estado = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.pais = string.Empty;
                                    XMLOriginal.Receptor.Domicilio.codigoPostal = string.Empty;
                                    XMLOriginal.serie = xml_3_3.Serie;
                                    XMLOriginal.folio = xml_3_3.Folio;
                                    XMLOriginal.Moneda = xml_3_3.Moneda;
                                    // The 3.2 model holds the exchange rate as text.
                                    XMLOriginal.TipoCambio = xml_3_3.TipoCambio.ToString();
                                    XMLOriginal.metodoDePago = xml_3_3.MetodoPago;
                                    XMLOriginal.condicionesDePago = xml_3_3.CondicionesDePago;
                                    XMLOriginal.formaDePago = xml_3_3.FormaPago;
                                    XMLOriginal.subTotal = xml_3_3.SubTotal;
                                    XMLOriginal.total = xml_3_3.Total;
                                    XMLOriginal.Conceptos = new List<Cfdi32.ComprobanteConcepto>();
                                    // Each 3.3 concept is mapped one to one; the 3.2 unit field
                                    // gets the 3.3 unit key.
                                    foreach (Cfdi33.ComprobanteConcepto concepto in xml_3_3.Conceptos)
                                    {
                                        Cfdi32.ComprobanteConcepto replaceConcepto = new Cfdi32.ComprobanteConcepto();
                                        replaceConcepto.cantidad = concepto.Cantidad;
                                        replaceConcepto.descripcion = concepto.Descripcion;
                                        replaceConcepto.importe = concepto.Importe;
                                        replaceConcepto.noIdentificacion = concepto.NoIdentificacion;
                                        replaceConcepto.unidad = concepto.ClaveUnidad;
                                        replaceConcepto.valorUnitario = concepto.ValorUnitario;
                                        XMLOriginal.Conceptos.Add(replaceConcepto);
                                    }
                                    XMLOriginal.Conceptos[0].descripcion = xml_3_3.Conceptos[0].Descripcion;
                                }

                                else
                                { XMLOriginal = xml_3_2; }
                                // Reads the whole file into a DataSet whose tables are named after
                                // the XML elements, so the Addenda check below can look for an
                                // element named InformacionAdicional.
                                DataSet _nomina = new DataSet();
                                _nomina.ReadXml(itemFile);
                                // Without an Addenda table that has rows and an
                                // InformacionAdicional column, neither payroll list is filled, and
                                // the document goes through the single-save path.
                                if (_nomina != null && _nomina.Tables.Contains("Addenda") && _nomina.Tables["Addenda"].Rows.Count > 0 && _nomina.Tables["Addenda"].Columns.Contains("InformacionAdicional"))
                                {
                                    // Only the first Addenda row decides which payroll builder is
                                    // used.
                                    if (_nomina.Tables["Addenda"].Rows[0]["InformacionAdicional"].ToString() == "Prestadores de Servicios Profesionales")
                                    {
                                        Nomina12List = recibo_bal.CreateNomina12Object3_3_List(_nomina, XMLOriginal);
                                    }
                                    else
                                        nominaList = recibo_bal.CreateNominaObject_List(itemFile, XMLOriginal);

                                }
                            }
                            #endregion

                            //Guardar todos los datos en la base de datos
                            if (pagsatList.Count == 0 && Nomina12List.Count == 0 && nominaList.Count == 0)
                            {
                                result = maestra.Save2(gMaestraInfo, gc_info, arrTraslado, arrRetencionInfo, StringLookup.wk(996417701), StringLookup.wk(996419517), cfdiTable, cfdiCXPTable, cfdiTable_TEMP, cfdiAutofactura, cfdiMateriales, cfdiTraza, cfdiImpuestos, cfdiCambio, ref tipoMovimiento, pagsatList, Nomina12List, cfdiNIFs, XMLOriginal, _nomina12, complemCE, cfdiFiscales, cfdiReembolso, cfdiPagoDiferido, conceptsExtra, NameTableCE2_0, valeDespensa, cfdiEstados, cfdiEstadosDetalle, null, string.Empty);
                                // A non-empty result from Save2 is an error message. Throwing it
                                // sends the file to ERRORES.
                                if (!string.IsNullOrEmpty(result))
                                    throw new Exception(result);

                            }
                            else
                            {
                                //Con complemento de Pago
                                string idgmaestra = gMaestraInfo.uuid;
                                string gMaestraXML = gMaestraInfo.XML;
                                if (pagsatList.Count > 0)
                                {
                                    for (int i = 0; i < pagsatList.Count; i++)
                                    {
                                        List<CLS_PagoSATInfo> pago = new List<CLS_PagoSATInfo>();
                                        pago.Add(pagsatList[i]);

                                        if (i > 0)
                                        {
                                            gMaestraInfo.XML = null;
                                            gMaestraInfo.uuid = string.Format("{0}-{1}", idgmaestra, i.ToString());
                                            gc_info.UUID = string.Format("{0}-{1}", idgmaestra, i.ToString());
                                        }
                                        result = maestra.Save2(gMaestraInfo, gc_info, arrTraslado, arrRetencionInfo, StringLookup.wk(996417701), StringLookup.wk(996419517), cfdiTable, cfdiCXPTable, cfdiTable_TEMP, cfdiAutofactura, cfdiMateriales, cfdiTraza, cfdiImpuestos, cfdiCambio, ref tipoMovimiento, pago, Nomina12List, cfdiNIFs, XMLOriginal, _nomina12, complemCE, cfdiFiscales, cfdiReembolso, cfdiPagoDiferido, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);

                                        if (!string.IsNullOrEmpty(result))
                                            throw new Exception(result);
                                    }
                                }

                                // Restores the XML cleared by the split saves, so the next loop
                                // and the catalog pass below still have it.
                                if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                {
                                    gMaestraInfo.XML = gMaestraXML;
                                }

                                if (Nomina12List.Count > 0)
                                {
                                    for (int i = 0; i < Nomina12List.Count; i++)
                                    {
                                        // Each list passed to Save2 holds one payroll entry, while
                                        // the full payment list is still passed alongside it.
                                        List<NominaEntity> nominaActualList = new List<NominaEntity>();
                                        nominaActualList.Add(Nomina12List[i]);
                                        if (i > 0)
                                        {
                                            gMaestraInfo.XML = null;
                                            gMaestraInfo.uuid = string.Format("{0}-{1}", idgmaestra, i.ToString());
                                            gc_info.UUID = string.Format("{0}-{1}", idgmaestra, i.ToString());
                                        }
                                        result = maestra.Save2(gMaestraInfo, gc_info, arrTraslado, arrRetencionInfo, StringLookup.wk(996417701), StringLookup.wk(996419517), cfdiTable, cfdiCXPTable, cfdiTable_TEMP, cfdiAutofactura, cfdiMateriales, cfdiTraza, cfdiImpuestos, cfdiCambio, ref tipoMovimiento, pagsatList, nominaActualList, cfdiNIFs, XMLOriginal, _nomina12, complemCE, cfdiFiscales, cfdiReembolso, cfdiPagoDiferido, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);

                                        if (!string.IsNullOrEmpty(result))
                                            throw new Exception(result);
                                    }
                                }

                                if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                {
                                    gMaestraInfo.XML = gMaestraXML;
                                }

                                if (nominaList.Count > 0)
                                {
                                    for (int i = 0; i < nominaList.Count; i++)
                                    {
                                        // Same UUID suffixing as the other loops; each entity is
                                        // passed on its own in the payroll entity argument.
                                        if (i > 0)
                                        {
                                            gMaestraInfo.XML = null;
                                            gMaestraInfo.uuid = string.Format("{0}-{1}", idgmaestra, i.ToString());
                                            gc_info.UUID = string.Format("{0}-{1}", idgmaestra, i.ToString());
                                        }

                                        result = maestra.Save2(gMaestraInfo, gc_info, arrTraslado, arrRetencionInfo, StringLookup.wk(996417701), StringLookup.wk(996419517), cfdiTable, cfdiCXPTable, cfdiTable_TEMP, cfdiAutofactura, cfdiMateriales, cfdiTraza, cfdiImpuestos, cfdiCambio, ref tipoMovimiento, pagsatList, Nomina12List, cfdiNIFs, XMLOriginal, nominaList[i], complemCE, cfdiFiscales, cfdiReembolso, cfdiPagoDiferido, null, string.Empty, null, string.Empty, string.Empty, null, string.Empty);

                                        if (!string.IsNullOrEmpty(result))
                                            throw new Exception(result);
                                    }
                                }

                                if (string.IsNullOrEmpty(gMaestraInfo.XML))
                                {
                                    gMaestraInfo.XML = gMaestraXML;
                                }

                            }

                            // Si todo va bien hasta este momento, hacer un intento
                            // de escribir los catalogos del documento.
                            if (!string.IsNullOrEmpty(gMaestraInfo.XML))
                            {
                                // ReadXML runs only when at least one import flag is on; the
                                // gathered data is written later by ImportData.
                                if (utilImport.ImportClient || utilImport.ImportProduct || utilImport.ImportSupplier || utilImport.ImportSupplierProduct || utilImport.ImportEmployee || utilImport.ImportEmployeeConcept)
                                {
                                    utilImport.ReadXML(gMaestraInfo.XML, 0);
                                }
                            }

                            //Registrar en la bitacora General de facturas timbradas
                            UpsertRow(currentUuid, "Leido con Éxito", true);
                        }
                        else
                        {
                            throw new Exception("El archivo XML no es válido.");
                        }
                    }
                    catch (Exception ex)
                    {
                        // Catching here keeps one bad file from stopping the batch; the message
                        // decides the file's fate in the finally block.
                        error = ex.Message;
                    }
                    finally
                    {
                        // Si ocurrio alguna excepción,mover el archivo actual
                        // a la carpeta de errores.
                        if (wasMoved)
                        {
                            // The ERRORES subfolder sits inside the import folder and is created
                            // the first time a file needs it.
                            string destFile = string.Format("{0}\\ERRORES", GetXmlFolder());
                            if (!Directory.Exists(destFile))
                            {
                                Directory.CreateDirectory(destFile);
                            }
                            string destinoError = Path.Combine(destFile, string.Format("{0}.xml", currentFileName));

                            // File.Move throws when the target exists, so an older failure with
                            // the same name is deleted first.
                            if (File.Exists(destinoError))
                            {
                                File.Delete(destinoError);

                            }

                            // An empty error or the literal "noerror" counts as success.
                            if (string.IsNullOrEmpty(error) || error == "noerror")
                            {
                                // Successful files are deleted unless the request asked to keep
                                // them.
                                if (!keepFiles && File.Exists(itemFile))//Si se quiere mantener el archivo que se leyo al finalizar el proceso
                                {
                                    File.Delete(itemFile);
                                }
                            }
                            else if (File.Exists(itemFile))
                            {
                                // Failed files are moved under their file name, for example
                                // ABC.xml to ERRORES\ABC.xml.
                                File.Move(itemFile, destinoError);
                            }

                            if (!string.IsNullOrEmpty(error) && error != "noerror")
                            {
                                // The stored message also names where the file went.
                                error = string.Format("ERROR: {0} ARCHIVO TRASLADADO A: {1}", error, destinoError);
                            }

                            if (!string.IsNullOrEmpty(error))
                            {
                                // The row is marked successful only for "noerror"; any real error
                                // is stored as a failure.
                                UpsertRow(currentUuid, error, error == "noerror");
                            }
                        }
                        else
                        {
                            // Reached only for a file that no longer exists; it is reported as
                            // failed with the "does not exist" message.
                            UpsertRow(currentUuid, error, false);
                        }

                        // One log entry is written for every file, whatever its outcome.
                        bitacoraInfo = new CLS_BitacoraInfo();
                        bitacoraInfo.Message = string.IsNullOrEmpty(error) ? "Leido con Éxito" : error;
                        bitacoraInfo.Evento = "Importación";
                        bitacoraInfo.FileName = string.Format("{0}.xml", currentFileName);
                        bitacoraInfo.FullFileName = itemFile;
                        bitacoraInfo.FechaImportacion = DateTime.Now;
                        if (gMaestraInfo != null)
                        {
                            // The XML is logged only when the last UUID is at most 36 characters
                            // long. After a split save the UUID carries a suffix, as in a
                            // 36-character UUID plus "-1" giving 38 characters, so no XML is
                            // logged for that document.
                            bitacoraInfo.XML = string.IsNullOrEmpty(gMaestraInfo.XML) ? string.Empty : (!string.IsNullOrEmpty(gMaestraInfo.uuid) && gMaestraInfo.uuid.Length > 36) ? string.Empty : gMaestraInfo.XML;
                            // Defaults to "Factura" when the document has no origin or was never
                            // parsed.
                            bitacoraInfo.Origen = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Factura" : gMaestraInfo.Origen;
                        }
                        else
                        {
                            bitacoraInfo.XML = string.Empty;
                            bitacoraInfo.Origen = "Factura";
                        }
                        bitacoraInfo.FechaDeEvento = DateTime.Now;
                        bitacoraInfo.Usuario = gUsuario.Login;
                        bitacoraInfo.SolicitudId = GetRequestInfo().Id;
                        bitacoraInfo.IdgMaestra = tipoMovimiento;
                        bitacora.Save(bitacoraInfo);
                    }
                }

            }

            //Procesar todos los datos recabados.
            SetStepMessage("Procesando actualizacion de datos.");

            // Writes all catalog data gathered from every batch. An exception here becomes the
            // return value.
            utilImport.ImportData();
            result = string.Empty;
        }
        catch (Exception ex)
        {
            result = ex.Message;
        }
        return result;
    }

    /// <summary>
    /// Adds one summary row per parsed invoice to the shared result table. The table and its
    /// fourteen columns are created on the first call, with the UUID column as the primary key.
    /// </summary>
    public void AddInvoiceRow2(CLS_gMaestraInfo invoice)
    {
        if (GetResultTable() == null)
        {
            SetResultTable(new DataTable());
        }

        string uuidColumn = StringLookup.wk(996438229);
        string issuerRfcColumn = StringLookup.wk(996446743);
        string issuerNameColumn = StringLookup.wk(996486177);
        string receiverRfcColumn = StringLookup.wk(996486601);
        string receiverNameColumn = StringLookup.wk(996486647);
        string invoiceDateColumn = StringLookup.wk(996486557);
        string stampDateColumn = StringLookup.wk(996417977);
        string totalColumn = StringLookup.wk(996438165);
        string originColumn = StringLookup.wk(996436257);
        string voucherTypeColumn = StringLookup.wk(996440297);
        string activeColumn = StringLookup.wk(996415695);
        string firstFlagColumn = StringLookup.wk(996486538);
        string secondFlagColumn = StringLookup.wk(996499901);
        string statusColumn = StringLookup.wk(996471425);

        DataTable table = GetResultTable();
        // The schema is added only to a table that has no columns yet, so later calls reuse it.
        if (table.Columns.Count == 0)
        {
            table.Columns.Add(new DataColumn(uuidColumn, typeof(string)));
            table.Columns.Add(new DataColumn(issuerRfcColumn, typeof(string)));
            table.Columns.Add(new DataColumn(issuerNameColumn, typeof(string)));
            table.Columns.Add(new DataColumn(receiverRfcColumn, typeof(string)));
            table.Columns.Add(new DataColumn(receiverNameColumn, typeof(string)));
            table.Columns.Add(new DataColumn(invoiceDateColumn, typeof(DateTime)));
            table.Columns.Add(new DataColumn(stampDateColumn, typeof(DateTime)));
            table.Columns.Add(new DataColumn(totalColumn, typeof(decimal)));
            table.Columns.Add(new DataColumn(originColumn, typeof(string)));
            table.Columns.Add(new DataColumn(voucherTypeColumn, typeof(string)));
            table.Columns.Add(new DataColumn(activeColumn, typeof(bool)));
            table.Columns.Add(new DataColumn(firstFlagColumn, typeof(bool)));
            table.Columns.Add(new DataColumn(secondFlagColumn, typeof(bool)));
            table.Columns.Add(new DataColumn(statusColumn, typeof(string)));
            // With UUID as the primary key, adding a second row with the same UUID throws a
            // ConstraintException; in the import loop this sends the file to ERRORES.
            table.PrimaryKey = new DataColumn[] { table.Columns[uuidColumn] };
        }

        // A null invoice only makes sure the table and its columns exist.
        if (invoice != null)
        {
            DataRow row = table.NewRow();
            row[uuidColumn] = invoice.uuid;
            row[issuerRfcColumn] = invoice.RFCEmisor;
            row[issuerNameColumn] = invoice.RazonSocialEmisor;
            row[receiverRfcColumn] = invoice.RFCReceptor;
            row[receiverNameColumn] = invoice.RazonSocialReceptor;
            row[invoiceDateColumn] = invoice.FechaFacturacion;
            row[stampDateColumn] = invoice.FechaTimbrado;
            row[totalColumn] = invoice.Total;
            row[originColumn] = invoice.Origen;
            row[voucherTypeColumn] = invoice.TipoComprobante;
            // A row is active when the invoice is not cancelled.
            row[activeColumn] = !invoice.Cancelado;
            // New rows start with both flags set and a fixed status text.
            row[firstFlagColumn] = true;
            row[secondFlagColumn] = true;
            row[statusColumn] = StringLookup.wk(996486760);
            table.Rows.Add(row);
        }
    }

    #region Consecutivo para identificar orden

    /// <summary>
    /// Looks up the elements named by a lookup key and, if one has non-blank text, stores that text
    /// and the invoice UUID on the given addenda and returns it. Returns null when the XML cannot
    /// be loaded, when no such element has text, or when any other exception occurs.
    /// </summary>
    public CLS_AddendaNumOrden_Info ExtractNumOrden(CLS_gMaestraInfo invoice, CLS_AddendaNumOrden_Info addenda)
    {
        try
        {
            string numOrden = string.Empty;
            XmlDocument document = new XmlDocument();
            try
            {
                // XML that cannot be parsed returns null here instead of reaching the outer
                // handler.
                document.LoadXml(invoice.XML);
            }
            catch (Exception)
            {
                return null;
            }

            if (document.DocumentElement != null)
            {
                // Elements are taken in document order and the first non-blank text wins. For
                // example, if the first element is empty and the second holds "123", the order
                // number is "123".
                foreach (XmlNode node in document.GetElementsByTagName(StringLookup.wk(996426465)))
                {
                    numOrden = node.InnerText;
                    if (!string.IsNullOrWhiteSpace(numOrden))
                        break;
                }

                // Returns null, so the caller's null-coalescing supplies a fresh object on its
                // next call.
                if (string.IsNullOrWhiteSpace(numOrden))
                    return null;

                // The object passed in is changed in place and returned.
                addenda.numOrden = numOrden;
                addenda.UUID = invoice.uuid;
            }
        }
        catch (Exception)
        {
            return null;
        }
        return addenda;
    }

    #endregion
}

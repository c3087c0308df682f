/*
 * Imports the downloaded CFDI XML files in a folder into the audit database one file at a time,
 * and records each file's outcome and a log entry. WS_ImportOverwrite reads the request's import
 * switches, looks up the table names each data group is saved under, and splits the folder's XML
 * files into batches. For each file it validates the XML, parses it as version 3.3 or 3.2, builds
 * the master and comprobante objects and saves them through Save2, either once or once per payment
 * or payroll entry. A finally block then moves failed files aside or deletes processed ones and
 * writes the log. After all batches, catalog data gathered from the XMLs is written.
 * GetAddendanumOrden reads an order number from a file's XML, and AddRowOmiteNomina adds a 'No
 * Permitido' row to the dtImported table.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Windows.Forms;
    using System.Xml;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
    using static LORVAVEX.PROCNASA.GLOBAL;
    using LORVAVEX.PROCNASA.BackgroundTask;
    using System.Data.OleDb;
    using CFDLib.Entities.Complementos.Nomina12;
    using CFDLib.Entities;
    using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

    internal partial class CLS_ImportarCFDISAT
    {
        #region "Methods"

        /// <summary>
        /// Returns an empty string when the whole run finishes, and the exception message when
        /// setup, batching or the final catalog import fails. Errors on a single file are caught
        /// inside the file loop, so one bad XML does not stop the others. It relies on fields set
        /// before the call, such as PathXMLs, WSSolicitudInfo and gMaestraDAl, and it updates
        /// MssgGeneral, MssgByXML and the progress fields as it goes.
        /// </summary>
        private string WS_ImportOverwrite()
        {
            try
            {
                // True when the configured license serial contains the fixed marker. The flag is
                // passed to both data layers and gates the order-number addenda lookup and its
                // table name.
                bool IsMISATIX = CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000") ? true : false;

                // Created once and shared by every file. GetAddendanumOrden writes into whatever
                // instance it receives and returns it, or returns null, and that return value
                // replaces this variable for the files that follow.
                CLS_AddendaNumOrden_Info entityAddendanumOrden = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info entityComplementoValesDeDespensa = new CLS_ValesDeDespensa_Info();

                // Reassigned per file only when the fuel statement option is on in the general
                // configuration. A null result from the lookup is what sets the flag on ioSat.
                CLS_EstadoDeCuentaCombustibleInfo entityEstadoDeCuentaCombustible = new CLS_EstadoDeCuentaCombustibleInfo();

                string estadoDeCuentaCombustibleGuid = string.Empty;

                MssgGeneral = "Iniciando importación...";
                CLS_Bitacora_BAL Bitacora_BAL = new CLS_Bitacora_BAL();
                Bitacora_BAL.ConnectionString = CONFIG.CONN_STRING_BOOK;
                // In this method ioSat does not save anything. It only carries IsMISATIX and
                // IsNullEstadoDeCuentaCombustible, which is set to true on the first file with no
                // fuel statement and is never reset here, so it stays true for the rest of the
                // run.
                CLS_SATProcess_DAL ioSat = new CLS_SATProcess_DAL();
                ioSat.IsMISATIX = IsMISATIX;
                Zalrevik.Core.EntityObjects.CLS_BitacoraInfo Bitacora = new Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                Zalrevik.Core.EntityObjects.CLS_gMaestraInfo MaestraInfo = new Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();

                //DATA LAYER
                CLS_gMaestraSAT_BAL dl = new CLS_gMaestraSAT_BAL();
                dl.SetIsMisatix(IsMISATIX);

                // Every save goes through dlSAT.Save2. A non-empty return string is treated as the
                // failure text for that file and thrown.
                CLS_gMaestraSAT_DAL dlSAT = new CLS_gMaestraSAT_DAL();

                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                // The company's own data is read once and shared by every per-file parser and by
                // UtilImport.
                CLS_CompaniaInfo DatosEmisor = CompaniaBAL.GetCompaniaInfo();

                // Loaded here for setup and loaded again at the start of every batch, so each
                // batch of up to 2000 files reads the configuration as it stands at that moment.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                // The default groupings and the commercial company list are read once and handed
                // to every CLS_IoXML_BAL created per file.
                List<Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo> agrupaciones = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();

                List<Zalrevik.Core.EntityObjects.CLS_CompConInfo> CompeComercialList = new Zalrevik.Core.BusinessLayer.CLS_ComConBAL().GetEntityObjects();

                // The Auto* fields copy the request's import switches. UtilImport receives the
                // same switches, and its copies are the ones checked before catalog data is read
                // from each XML.
                AutoImmportClient = WSSolicitudInfo.ImportClients;
                AutoImmportSupplier = WSSolicitudInfo.ImportSuppliers;
                AutoImmportTrabajador = WSSolicitudInfo.ImportEmployes;
                AutoImmportProduct = WSSolicitudInfo.ImportProducts;
                AutoImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct;
                AutoImportTrabajadorProduct = WSSolicitudInfo.ImportEmployesProduct;

                // When true, files that imported or already existed stay in the folder; when
                // false, the finally block deletes them. Failed files are moved to the error
                // folder either way.
                bool KeepFiles = WSSolicitudInfo.KeepFiles;

                // UtilImport collects client, supplier, employee and product data from each saved
                // XML through ReadXML and writes all of it at the end through ImportData.
                UtilImport = new CLS_UtilImport
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = DatosEmisor,
                    ImportClient = WSSolicitudInfo.ImportClients,
                    ImportProduct = WSSolicitudInfo.ImportProducts,
                    ImportSupplier = WSSolicitudInfo.ImportSuppliers,
                    ImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct,
                    ImportEmployee = WSSolicitudInfo.ImportEmployes,
                    ImportEmployeeConcept = WSSolicitudInfo.ImportEmployesProduct
                };

                //  Se obtiene el módulo de impuestos traslados (Aud_ImpuestosTraslados)
                string NombreModuloImpuestosTraslado = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosTraslados");
                //  Se obtiene el módulo de impuestos retenciones (Aud_ImpuestosRetenciones)
                string NombreModuloImpuestosRetenciones = gMaestraDAl.GetHeaderTableName("Aud_ImpuestosRetenciones");
                //  Se obtiene el módulo de cabecero de nómina
                string NombreModuloImpuestosGcomprobanteEnc = gMaestraDAl.GetHeaderTableName("gComprobanteSATENC");
                //  Se obtiene el módulo de detalle de nómina
                string NombreModuloImpuestosGcomprobanteDet = gMaestraDAl.GetDetailTableName("gComprobanteSATENC");
                //  Se obtiene el módulo de pagos
                string NombreModuloPago = gMaestraDAl.GetHeaderTableName("ComplementosPagosPagoSAT");
                //  Se obtiene el módulo de documentos relacionados
                string NombreModuloDocRelacionado = gMaestraDAl.GetHeaderTableName("ComplementosPagosDoctoRelacionadoSAT");
                //  Se obtiene el módulo de impuestos 
                string NombreModuloImpuestos = gMaestraDAl.GetHeaderTableName("ComplementosPagosImpuestosSAT");
                //  Se obtiene el módulo de retenciones del complemento de pagos
                string NombreModuloRetencion = gMaestraDAl.GetHeaderTableName("ComplementosPagosRetencionSAT");
                //  Se obtiene el módulo de traslados
                string NombreModuloTraslado = gMaestraDAl.GetHeaderTableName("ComplementosPagosTrasladoSAT");
                //  Se obtiene el módulo de recibos
                string NombreModuloRecibos = gMaestraDAl.GetHeaderTableName("gRecibosSAT");
                //  Se obtiene el módulo de comercio exterior
                string NombreModuloComercioExterior = gMaestraDAl.GetHeaderTableName("ComercioExteriorSAT");
                //  Se obtiene el módulo de mercancia de comercio exterior
                string NombreModuloComercioExteriorMercancia = gMaestraDAl.GetHeaderTableName("ComercioExteriorMercanciaSAT");
                // Se obtiene el módulo de descripcion especifica de mercancia de comercio exterior
                string NombreModuloComercioExteriorDescripcionEspecificaMercancia = gMaestraDAl.GetHeaderTableName("MercanciaDescripcionEspecificaSAT");
                //  Se obtiene el módulo de impuestos x producto
                string NombreModuloImpuestoProducto = gMaestraDAl.GetHeaderTableName("Aud_ImpuestoProducto");

                // The order-number addenda table name is looked up only under the license flag and
                // otherwise stays empty, matching the addenda object, which is also only read
                // under that flag.
                string NombreModuloAddendanumOrden = string.Empty;
                if (IsMISATIX) NombreModuloAddendanumOrden = gMaestraDAl.GetHeaderTableName("AddendaNumOrdenSAT");

                // The vales de despensa complement uses two tables resolved from the same key: the
                // header through GetHeaderTableName and the detail through GetDetailTableName.
                string NombreModuloComplementoValesDeDespensa = gMaestraDAl.GetHeaderTableName("ValesDeDespensaSAT");
                string NombreModuloComplementoValesDeDespensaDetalle = gMaestraDAl.GetDetailTableName("ValesDeDespensaSAT");

                string NombreModuloEstadoDeCuentaCombustible = gMaestraDAl.GetHeaderTableName("EstadoDeCuentaCombustibleSAT");
                // The files are counted once here and enumerated again below. The count drives
                // both the final batch flush and the progress step.
                MssgGeneral = "Cargando información de directorio...";
                DirectoryInfo RootDir = new DirectoryInfo(PathXMLs);
                int ListFiles = RootDir.GetFiles("*.xml").Count();
                // grupoFiles holds batches of at most 2000 full paths, and miniLista is the batch
                // currently being filled.
                List<List<string>> grupoFiles = new List<List<string>>();
                List<string> miniLista = new List<string>();
                int processCountFiles = 0;
                int cont = 0;

                foreach (FileInfo FileO in RootDir.GetFiles("*.xml"))
                {
                    miniLista.Add(FileO.FullName);
                    cont++;
                    processCountFiles++;
                    // A batch closes when it reaches 2000 files or when the last counted file is
                    // added. With 4500 files, the batches close at 2000 and 4000, and cont
                    // reaching 4500 flushes the remaining 500, giving batches of 2000, 2000 and
                    // 500.
                    if (processCountFiles == 2000 || cont == ListFiles)
                    {
                        grupoFiles.Add(miniLista);
                        miniLista = new List<string>();
                        processCountFiles = 0;
                    }
                }

                // The progress share per file, in percent. For example, 400 files give a step of
                // 0.25. The divisor falls back to 1 for a folder with no XML files, so the step
                // does not become infinite.
                this.ProgressAmount = 100d / (ListFiles > 0 ? ListFiles : 1d);

                // Stores the progress value as it stands before any file is processed.
                this.ProgressCounterBack = this.ProgressImport;

                List<string> RelsTraslado = new List<string>();
                List<string> RelsRetenciones = new List<string>();
                List<string> Recibos = new List<string>();
                List<string> UUIDsTimbrados = new List<string>();

                //  Archivos que llegan a la carpeta
                foreach (List<string> itemRelDoc in grupoFiles)
                {
                    // Runs once per batch, before any file of that batch is read, using the same
                    // data-layer object that detects versions.
                    this.InicializarBooksAdicionales(dl);
                    RelsTraslado = new List<string>();
                    RelsRetenciones = new List<string>();
                    Recibos = new List<string>();
                    UUIDsTimbrados = new List<string>();
                    MssgGeneral = "Leyendo los XMLs descargados...";
                    this.ConfGeneralInfo = this.ConfGeneralBAL.GetGeneralConfigInfo();
                    foreach (string FileOItem in itemRelDoc)
                    {
                        // Counts files across all batches, so the position shown in the status
                        // message keeps rising past 2000 instead of restarting with each batch.
                        this.ContFilesProcessed++;
                        string ErrorMssg = string.Empty;
                        // FlagBlockFile stays true for every file except one that no longer
                        // exists, and the finally block only moves or deletes a file when it is
                        // true. IdgMaestraSuccefull holds whatever Save2 writes into its ref
                        // parameter, and stays 0 when no save is reached.
                        bool FlagBlockFile = true;
                        int IdgMaestraSuccefull = 0;

                        // UUIDFile is the name between the last backslash and the last dot. For
                        // C:\dl\ABC.xml the backslash is at 5 and the dot at 9, so Substring(6, 3)
                        // gives ABC. Any failure inside this try becomes ErrorMssg and the loop
                        // moves on to the next file.
                        try
                        {
                            // getting Uuid name
                            UUIDFile = FileOItem.Substring(FileOItem.LastIndexOf("\\") + 1, FileOItem.LastIndexOf(".") - FileOItem.LastIndexOf("\\") - 1);
                            // UUIDActivo starts as the file name and is replaced by the parsed
                            // UUID once the CFDI has been read, so results for files that fail
                            // before parsing are recorded under their file name.
                            UUIDActivo = this.UUIDFile;
                            // A file listed earlier may be gone by now. FlagBlockFile is cleared
                            // before throwing, so the finally block neither moves nor deletes
                            // anything and only records the failure with a false flag.
                            if (!File.Exists(FileOItem))
                            {
                                FlagBlockFile = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            // Shows the position as 'n de total [UUID]', for example '5 de 400
                            // [ABC]' for the fifth of 400 files.
                            MssgByXML = string.Format("{1} de {2} [{0}]", this.UUIDFile.ToUpper(), this.ContFilesProcessed, ListFiles);
                            this.IncrementProgress();

                            Bitacora = new Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                            // MaestraInfo is reset to null so that, if validation fails, the log
                            // written in finally reports an unknown origin and no XML.
                            MaestraInfo = null;

                            //  CFDI valido
                            CLS_IoXML_BAL ioFactura = new CLS_IoXML_BAL() { FacturakInfo = DatosEmisor, GralConfig = ConfGeneralInfo, AgrupacionesList = agrupaciones, CompanyList = CompeComercialList };

                            // A file that fails IsValid skips all parsing and throws 'El XML no es
                            // válido.', which sends it to the error folder.
                            if (ioFactura.IsValid(FileOItem))
                            {
                                MaestraInfo = new Zalrevik.Core.EntityObjects.CLS_gMaestraInfo();
                                MaestraInfo.XML = ioFactura.ReadTextFile(FileOItem);
                                // The raw XML text is kept on MaestraInfo and a provisional
                                // comprobante object is built from it. The version branch below
                                // replaces that object with one built from the typed document.
                                CLS_gComprobanteInfo gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, MaestraInfo, 0);
                                Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante comprobante33 = new Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante();
                                Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobante32 = new Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                                // Only the exact string 3.3 takes the first branch; any other
                                // value, including an empty one, is parsed as 3.2.
                                string versioncfdi = dl.GetVersionComprobante(MaestraInfo.XML);
                                //  Obtención de información de cada CFDI
                                if (versioncfdi == "3.3")
                                {
                                    // The typed document is loaded and MaestraInfo is filled, then
                                    // the parser is given local withholdings, the lodging tax and
                                    // local transfers before the comprobante object is built.
                                    // UUIDActivo switches to the parsed UUID before the addenda
                                    // and complement lookups, which read MaestraInfo.
                                    comprobante33 = Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileOItem);
                                    MaestraInfo = ioFactura.GetXMLInfo3_3(MaestraInfo, comprobante33, Bitacora);
                                    ioFactura.SetRetencionesLocales33(comprobante33);
                                    ioFactura.SetImpuestoISH(ref MaestraInfo, comprobante33);
                                    ioFactura.SetTrasladosLocales33(comprobante33);
                                    gComprobanteInfo = ioFactura.CreategComprobanteObject3_3(gComprobanteInfo, comprobante33, FileOItem);
                                    UUIDActivo = MaestraInfo.uuid;
                                    // Receives the shared instance and returns it filled, or null
                                    // when no order number is found. That result is what the
                                    // single-save path passes to Save2.
                                    if (IsMISATIX) entityAddendanumOrden = GetAddendanumOrden(MaestraInfo, entityAddendanumOrden);
                                    entityComplementoValesDeDespensa = GetComplementoValesDeDespensa(MaestraInfo);
                                    // The fuel statement is read only when the option is on in the
                                    // general configuration. A null result raises ioSat's flag for
                                    // the rest of the run.
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        entityEstadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(MaestraInfo);
                                        if (entityEstadoDeCuentaCombustible == null)
                                        {
                                            ioSat.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }
                                else //  Si es CFDI 3.2
                                {
                                    // The 3.2 branch has no local-withholdings step; otherwise it
                                    // follows the 3.3 branch, building the comprobante object
                                    // through the static CreategComprobanteObject overload.
                                    comprobante32 = Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileOItem);
                                    MaestraInfo = ioFactura.GetXMLInfo(MaestraInfo, comprobante32, Bitacora);
                                    ioFactura.SetImpuestoISH(ref MaestraInfo, comprobante32);
                                    ioFactura.SetTrasladosLocales32(comprobante32);
                                    gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, comprobante32, FileOItem);
                                    UUIDActivo = MaestraInfo.uuid;
                                    if (IsMISATIX) entityAddendanumOrden = GetAddendanumOrden(MaestraInfo, entityAddendanumOrden);
                                    entityComplementoValesDeDespensa = GetComplementoValesDeDespensa(MaestraInfo);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        entityEstadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(MaestraInfo);
                                        if (entityEstadoDeCuentaCombustible == null)
                                        {
                                            ioSat.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }

                                // The file is registered through AddRowToImported before any save
                                // is tried. SetResultToImported later records its outcome under
                                // UUIDActivo.
                                this.AddRowToImported(MaestraInfo);

                                // The tax, payment and foreign-trade lists come from the same
                                // ioFactura that parsed this file. A non-empty payment list makes
                                // the save below split into one call per payment.
                                List<CLS_ImpuestosTrasladosInfo> RelList = ioFactura.GetImpuestosTrasladados();
                                List<CLS_ImpuestosRetencionesInfo> RetList = ioFactura.GetImpuestosRetenidos();
                                List<CLS_PagoSATInfo> PagoList = ioFactura.GetPagos();
                                List<CLS_ComercioExteriorSATInfo> ComercioExteriorList = ioFactura.GetComercioExteriorList();

                                CLS_ReciboSAT_BAL RecibosDeNomina = new CLS_ReciboSAT_BAL();
                                Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante cfdiRec = new Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();

                                // Two payroll lists of different types exist: NominaList for
                                // version 1.2 entries and nominaList for other versions. Both
                                // start empty, at most one of them is filled, and only for payroll
                                // receipts. The empty nomina object is passed to every save except
                                // the per-entry calls for the other versions.
                                CFDLib.Entities.Complementos.Nomina12.NominaEntity Nomina12 = new CFDLib.Entities.Complementos.Nomina12.NominaEntity();
                                List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> NominaList = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();

                                CFDLib.Entities.NominaEntity nomina = new CFDLib.Entities.NominaEntity();
                                List<CFDLib.Entities.NominaEntity> nominaList = new List<CFDLib.Entities.NominaEntity>();

                                // Payroll handling applies only when the parsed origin equals this
                                // exact text. Every other CFDI keeps both payroll lists empty.
                                if (MaestraInfo.Origen == "Recibos de Nómina")
                                {
                                    //  Nomina only 3.2
                                    if (versioncfdi == "3.3")
                                    {
                                        // The receipt builders take a 3.2 comprobante, so a 3.3
                                        // document is copied into that shape. The copy takes the
                                        // complement nodes, the issuer and receiver RFC and name
                                        // with an empty address, the series, folio, currency,
                                        // payment fields and totals, and each concept, with
                                        // ClaveUnidad placed in unidad.
                                        cfdiRec.Complemento = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();
                                        cfdiRec.Complemento.Any = comprobante33.Complemento.Any;
                                        cfdiRec.Emisor = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor()
                                        {
                                            rfc = comprobante33.Emisor.Rfc,
                                            nombre = comprobante33.Emisor.Nombre
                                        };
                                        cfdiRec.Receptor = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor()
                                        {
                                            rfc = comprobante33.Receptor.Rfc,
                                            nombre = comprobante33.Receptor.Nombre,
                                            Domicilio = new Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion()
                                            {
                                                calle = "",
                                                noExterior = "",
                                                noInterior = "",
                                                referencia = "",
                                                colonia = "",
                                                localidad = "",
                                                municipio = "",
                                                estado = "",
                                                pais = "",
                                                codigoPostal = ""
                                            }
                                        };
                                        cfdiRec.serie = comprobante33.Serie;
                                        cfdiRec.folio = comprobante33.Folio;
                                        cfdiRec.Moneda = comprobante33.Moneda;
                                        // The exchange rate is held as text in the 3.2 model, so
                                        // the 3.3 value is converted with ToString.
                                        cfdiRec.TipoCambio = comprobante33.TipoCambio.ToString();
                                        cfdiRec.metodoDePago = comprobante33.MetodoPago;
                                        cfdiRec.condicionesDePago = comprobante33.CondicionesDePago;
                                        cfdiRec.formaDePago = comprobante33.FormaPago;
                                        cfdiRec.subTotal = comprobante33.SubTotal;
                                        cfdiRec.total = comprobante33.Total;
                                        cfdiRec.Conceptos = new List<Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                        foreach (var concepto in comprobante33.Conceptos)
                                        {
                                            Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto NC = new Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                            NC.cantidad = concepto.Cantidad;
                                            NC.descripcion = concepto.Descripcion;
                                            NC.importe = concepto.Importe;
                                            NC.noIdentificacion = concepto.NoIdentificacion;
                                            NC.unidad = concepto.ClaveUnidad;
                                            NC.valorUnitario = concepto.ValorUnitario;
                                            cfdiRec.Conceptos.Add(NC);
                                        }
                                        cfdiRec.Conceptos[0].descripcion = comprobante33.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        // A 3.2 document is used as it is; cfdiRec and
                                        // comprobante32 refer to the same object.
                                        cfdiRec = comprobante32;
                                    }

                                    // DataSet.ReadXml infers tables from element names, so a
                                    // payroll complement yields a Nomina table whose Version
                                    // attribute becomes a column. This detects the payroll version
                                    // without the typed model.
                                    DataSet dsXML = new DataSet();
                                    dsXML.ReadXml(FileOItem);
                                    List<CoreFoundation.eBook.BusinessLayer.CLS_BookDataset> BookDatasets = new List<CoreFoundation.eBook.BusinessLayer.CLS_BookDataset>();
                                    string Version = "";
                                    if (dsXML != null && dsXML.Tables.Contains("Nomina"))
                                    {
                                        if (dsXML.Tables["Nomina"].Rows.Count > 0)
                                        {
                                            if (dsXML.Tables["Nomina"].Columns.Contains("Version"))
                                            {
                                                // Version 1.2 builds Nomina12 entries from the data
                                                // set. Any other version value goes to the other
                                                // builder, which reads the file again. With no
                                                // Nomina table, no rows or no Version column,
                                                // neither list is filled and the receipt is saved
                                                // like any other CFDI.
                                                if (dsXML.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                                {
                                                    Version = "1.2";
                                                    NominaList = RecibosDeNomina.CreateNomina12Object3_3_List(dsXML, cfdiRec);
                                                }
                                                else
                                                {
                                                    Version = "1.1";
                                                    nominaList = RecibosDeNomina.CreateNominaObject_List(FileOItem, cfdiRec);
                                                }
                                            }
                                        }
                                    }
                                }

                                // With no payments and no payroll entries, the CFDI is saved in
                                // one Save2 call. This is the only call that passes the addenda
                                // and vales objects and their table names. The two tax tables are
                                // passed by their fixed key names, not by the names looked up
                                // earlier.
                                if (PagoList.Count == 0 && NominaList.Count == 0 && nominaList.Count == 0)
                                {
                                    //  Guardando CFDI
                                    string SaveMsj = dlSAT.Save2(MaestraInfo, gComprobanteInfo, RelList, RetList,
                                        //  MODULOS
                                        "Aud_ImpuestosTraslados",
                                        "Aud_ImpuestosRetenciones",
                                        NombreModuloImpuestosGcomprobanteEnc,
                                        NombreModuloImpuestosGcomprobanteDet,
                                        NombreModuloImpuestoProducto,
                                        NombreModuloPago,
                                        NombreModuloDocRelacionado,
                                        NombreModuloImpuestos,
                                        NombreModuloRetencion,
                                        NombreModuloTraslado,
                                        ref IdgMaestraSuccefull, PagoList, NominaList, NombreModuloRecibos, cfdiRec, nomina, ComercioExteriorList,
                                        NombreModuloComercioExterior, NombreModuloComercioExteriorMercancia, NombreModuloComercioExteriorDescripcionEspecificaMercancia,
                                        entityAddendanumOrden, NombreModuloAddendanumOrden, entityComplementoValesDeDespensa, NombreModuloComplementoValesDeDespensa,
                                        NombreModuloComplementoValesDeDespensaDetalle, null, "");

                                    // Any message from Save2 ends this file. The finally block
                                    // later treats 'El comprobante ya existe' as a success.
                                    if (!string.IsNullOrEmpty(SaveMsj))
                                        throw new Exception(SaveMsj);
                                }
                                else
                                {
                                    // The base UUID and the original XML are kept because the
                                    // split saves below clear MaestraInfo.XML and overwrite the
                                    // UUIDs for every entry after the first.
                                    string uuidBase = MaestraInfo.uuid;
                                    string cadenaXMLMaestraInfo = MaestraInfo.XML;

                                    if (PagoList.Count > 0)
                                    {
                                        for (int i = 0; i < PagoList.Count; i++)
                                        {
                                            // Each call gets a one-element list holding only the
                                            // current payment, while both payroll lists are passed
                                            // whole.
                                            List<CLS_PagoSATInfo> RelListSelected = new List<CLS_PagoSATInfo>();
                                            RelListSelected.Add(PagoList[i]);
                                            // The first entry keeps the real UUID and the XML.
                                            // Each later entry is saved with the XML cleared and
                                            // its index appended, so three payments are saved as
                                            // ABC, ABC-1 and ABC-2.
                                            if (i > 0)
                                            {
                                                MaestraInfo.XML = null;
                                                MaestraInfo.uuid = string.Format("{0}-{1}", uuidBase, i.ToString());

                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", uuidBase, i.ToString());
                                            }

                                            string SaveMsj2 = dlSAT.Save2(MaestraInfo, gComprobanteInfo, RelList, RetList,
                                                //  MODULOS
                                                "Aud_ImpuestosTraslados",
                                                "Aud_ImpuestosRetenciones",
                                                NombreModuloImpuestosGcomprobanteEnc,
                                                NombreModuloImpuestosGcomprobanteDet,
                                                NombreModuloImpuestoProducto,
                                                NombreModuloPago,
                                                NombreModuloDocRelacionado,
                                                NombreModuloImpuestos,
                                                NombreModuloRetencion,
                                                NombreModuloTraslado,
                                                ref IdgMaestraSuccefull, RelListSelected, NominaList, NombreModuloRecibos, cfdiRec, nomina, ComercioExteriorList,
                                                NombreModuloComercioExterior, NombreModuloComercioExteriorMercancia, NombreModuloComercioExteriorDescripcionEspecificaMercancia,
                                                null, "", null, "", "", null, "");

                                            if (!string.IsNullOrEmpty(SaveMsj2))
                                                throw new Exception(SaveMsj2);
                                        }
                                    }

                                    // Restores the XML cleared by the loop so later steps see it.
                                    // The uuid keeps the last suffix used, for example ABC-2 after
                                    // three payments.
                                    if (string.IsNullOrEmpty(MaestraInfo.XML))
                                    {
                                        MaestraInfo.XML = cadenaXMLMaestraInfo;
                                    }

                                    if (NominaList.Count > 0)
                                    {
                                        // The same split as for payments, with one version 1.2
                                        // entry per call and the payment list passed whole. The
                                        // index suffix restarts at 0 in this loop.
                                        for (int x = 0; x < NominaList.Count; x++)
                                        {
                                            List<CFDLib.Entities.Complementos.Nomina12.NominaEntity> NominaListSelected = new List<CFDLib.Entities.Complementos.Nomina12.NominaEntity>();
                                            NominaListSelected.Add(NominaList[x]);
                                            if (x > 0)
                                            {
                                                MaestraInfo.XML = null;
                                                MaestraInfo.uuid = string.Format("{0}-{1}", uuidBase, x.ToString());

                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", uuidBase, x.ToString());
                                            }

                                            string SaveMsj2 = dlSAT.Save2(MaestraInfo, gComprobanteInfo, RelList, RetList,
                                                //  MODULOS
                                                "Aud_ImpuestosTraslados",
                                                "Aud_ImpuestosRetenciones",
                                                NombreModuloImpuestosGcomprobanteEnc,
                                                NombreModuloImpuestosGcomprobanteDet,
                                                NombreModuloImpuestoProducto,
                                                NombreModuloPago,
                                                NombreModuloDocRelacionado,
                                                NombreModuloImpuestos,
                                                NombreModuloRetencion,
                                                NombreModuloTraslado,
                                                ref IdgMaestraSuccefull, PagoList, NominaListSelected, NombreModuloRecibos, cfdiRec, nomina, ComercioExteriorList,
                                                NombreModuloComercioExterior, NombreModuloComercioExteriorMercancia, NombreModuloComercioExteriorDescripcionEspecificaMercancia,
                                                null, "", null, "", "", null, "");

                                            if (!string.IsNullOrEmpty(SaveMsj2))
                                                throw new Exception(SaveMsj2);
                                        }
                                    }

                                    if (string.IsNullOrEmpty(MaestraInfo.XML))
                                    {
                                        MaestraInfo.XML = cadenaXMLMaestraInfo;
                                    }

                                    if (nominaList.Count > 0)
                                    {
                                        // Entries of the other payroll versions are split the same
                                        // way, but each entry travels through the single nomina
                                        // argument while all list arguments stay whole.
                                        for (int i = 0; i < nominaList.Count; i++)
                                        {
                                            if (i > 0)
                                            {
                                                MaestraInfo.XML = null;
                                                MaestraInfo.uuid = string.Format("{0}-{1}", uuidBase, i.ToString());

                                                gComprobanteInfo.UUID = string.Format("{0}-{1}", uuidBase, i.ToString());
                                            }

                                            string SaveMsj2 = dlSAT.Save2(MaestraInfo, gComprobanteInfo, RelList, RetList,
                                                //  MODULOS
                                                "Aud_ImpuestosTraslados",
                                                "Aud_ImpuestosRetenciones",
                                                NombreModuloImpuestosGcomprobanteEnc,
                                                NombreModuloImpuestosGcomprobanteDet,
                                                NombreModuloImpuestoProducto,
                                                NombreModuloPago,
                                                NombreModuloDocRelacionado,
                                                NombreModuloImpuestos,
                                                NombreModuloRetencion,
                                                NombreModuloTraslado,
                                                ref IdgMaestraSuccefull, PagoList, NominaList, NombreModuloRecibos, cfdiRec, nominaList[i], ComercioExteriorList,
                                                NombreModuloComercioExterior, NombreModuloComercioExteriorMercancia, NombreModuloComercioExteriorDescripcionEspecificaMercancia,
                                                null, "", null, "", "", null, "");

                                            if (!string.IsNullOrEmpty(SaveMsj2))
                                                throw new Exception(SaveMsj2);
                                        }
                                    }

                                    // After the last split the XML is restored once more, so the
                                    // catalog reading below receives the full document whenever
                                    // one was read.
                                    if (string.IsNullOrEmpty(MaestraInfo.XML))
                                    {
                                        MaestraInfo.XML = cadenaXMLMaestraInfo;
                                    }
                                }

                                // Catalog data is read only when the XML is present and at least
                                // one import switch is on. ReadXML collects it, and ImportData
                                // writes it after all batches.
                                if (!string.IsNullOrEmpty(MaestraInfo.XML) && (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept))
                                    UtilImport.ReadXML(MaestraInfo.XML, 0);

                                // Marks the file as imported under UUIDActivo. The finally block
                                // then records nothing more, because ErrorMssg stays empty.
                                SetResultToImported(UUIDActivo, "OK", true);
                            }
                            else
                            {
                                throw new Exception("El XML no es válido.");
                            }
                        }
                        catch (Exception ex)
                        {
                            // Only the message is kept. The finally block uses it to decide what
                            // happens to the file and what the log says.
                            ErrorMssg = ex.Message;
                        }
                        finally
                        {
                            // Runs for every file. When the file was present, any older copy with
                            // the same name in ERRORES_IMPORTAR under PathXMLs is deleted first,
                            // so moving a file that failed again does not collide with it. When
                            // the file was missing, no file is touched and the error is recorded
                            // with a false flag.
                            if (FlagBlockFile)
                            {
                                string newPath = string.Format("{0}\\ERRORES_IMPORTAR\\", this.PathXMLs);
                                if (!Directory.Exists(newPath))
                                    Directory.CreateDirectory(newPath);

                                string newFile = Path.Combine(newPath, this.UUIDFile + ".xml");
                                if (File.Exists(newFile))
                                    File.Delete(newFile);

                                // A clean import and an already existing comprobante are handled
                                // the same way: the source file is deleted unless KeepFiles is
                                // set. Any other error moves the file into the error folder.
                                if (string.IsNullOrEmpty(ErrorMssg) || ErrorMssg == "El comprobante ya existe")
                                {
                                    if (!KeepFiles)
                                        if (File.Exists(FileOItem))
                                            File.Delete(FileOItem);
                                }
                                else
                                {
                                    if (File.Exists(FileOItem))
                                        File.Move(FileOItem, newFile);
                                }

                                // Other errors get the error-folder path appended, for example 'El
                                // XML no es válido. [C:\dl\ERRORES_IMPORTAR\ABC.xml]'. The
                                // duplicate message stays as it is and is recorded with a success
                                // flag of true.
                                if (!string.IsNullOrEmpty(ErrorMssg) && ErrorMssg != "El comprobante ya existe")
                                    ErrorMssg = string.Format("{0} [{1}]", ErrorMssg, newFile);

                                if (!string.IsNullOrEmpty(ErrorMssg))
                                    SetResultToImported(this.UUIDActivo, ErrorMssg, ErrorMssg == "El comprobante ya existe");
                            }
                            else
                                SetResultToImported(UUIDActivo, ErrorMssg, false);

                            // A fresh log entry is built and saved for every file, whether it
                            // succeeded or not, with OK as the message when there was no error.
                            Bitacora = new Zalrevik.Core.EntityObjects.CLS_BitacoraInfo();
                            Bitacora.Message = string.IsNullOrEmpty(ErrorMssg) ? "OK" : ErrorMssg;
                            Bitacora.Evento = "Importación";
                            Bitacora.FileName = string.Format("{0}.xml", this.UUIDFile);
                            Bitacora.FullFileName = FileOItem;
                            Bitacora.FechaImportacion = DateTime.Now;

                            if (MaestraInfo != null)
                            {
                                // The XML is logged only for an unsuffixed UUID. After a split
                                // save the uuid carries a suffix, so it is longer than the 36
                                // characters of a standard UUID (36 plus '-1' makes 38), and the
                                // log then stores no XML.
                                Bitacora.XML = string.IsNullOrEmpty(MaestraInfo.XML) ? "" : (!string.IsNullOrEmpty(MaestraInfo.uuid) && MaestraInfo.uuid.Length > 36) ? "" : MaestraInfo.XML;
                                Bitacora.Origen = string.IsNullOrEmpty(MaestraInfo.Origen) ? "Desconocido" : MaestraInfo.Origen;
                            }
                            else
                            {
                                Bitacora.XML = "";
                                Bitacora.Origen = "Desconocido";
                            }
                            Bitacora.FechaDeEvento = DateTime.Now;
                            Bitacora.Usuario = gUsuario.Login;
                            Bitacora.SolicitudId = WSSolicitudInfo.Id;
                            // Holds whatever Save2 last wrote into the ref id, or 0 when no save
                            // ran.
                            Bitacora.IdgMaestra = IdgMaestraSuccefull;

                            Bitacora_BAL.Save(Bitacora);
                        }
                    }
                }

                MssgGeneral = "Alta automática de catálogos...";
                // The catalog entries gathered from every file are written once here, after all
                // batches. A failure here returns its message as the method's result.
                UtilImport.ImportData();

                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>
        /// Adds one row marked 'No Permitido' to dtImported, with Descargado and Importado set to
        /// true and Estado set to the inverse of Cancelado. The schema is built on first use with
        /// UUID as the primary key, so adding a second row with the same UUID throws a
        /// ConstraintException. A null argument only makes sure the table and its schema exist.
        /// </summary>
        public void AddRowOmiteNomina(Zalrevik.Core.EntityObjects.CLS_gMaestraInfo _MaestraInfo)
        {
            if (dtImported == null)
                dtImported = new DataTable();

            // Columns are created only when the table has none, so a table already set up
            // elsewhere keeps its schema and must contain these column names for the row
            // assignments below to succeed.
            if (dtImported.Columns.Count == 0)
            {
                dtImported.Columns.Add(new DataColumn("UUID", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCEmisor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialEmisor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RFCReceptor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("RazonSocialReceptor", typeof(string)));
                dtImported.Columns.Add(new DataColumn("FechaEmision", typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("FechaTimbrado", typeof(DateTime)));
                dtImported.Columns.Add(new DataColumn("Total", typeof(decimal)));
                dtImported.Columns.Add(new DataColumn("Origen", typeof(string)));
                dtImported.Columns.Add(new DataColumn("TipoComprobante", typeof(string)));
                dtImported.Columns.Add(new DataColumn("Estado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Descargado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Importado", typeof(bool)));
                dtImported.Columns.Add(new DataColumn("Resultado", typeof(string)));
                dtImported.PrimaryKey = new DataColumn[] { dtImported.Columns["UUID"] };
            }

            if (_MaestraInfo != null)
            {
                DataRow iRow = dtImported.NewRow();
                iRow["UUID"] = _MaestraInfo.uuid;
                iRow["RFCEmisor"] = _MaestraInfo.RFCEmisor;
                iRow["RazonSocialEmisor"] = _MaestraInfo.RazonSocialEmisor;
                iRow["RFCReceptor"] = _MaestraInfo.RFCReceptor;
                iRow["RazonSocialReceptor"] = _MaestraInfo.RazonSocialReceptor;
                iRow["FechaEmision"] = _MaestraInfo.FechaFacturacion;
                iRow["FechaTimbrado"] = _MaestraInfo.FechaTimbrado;
                iRow["Total"] = _MaestraInfo.Total;
                iRow["Origen"] = _MaestraInfo.Origen;
                iRow["TipoComprobante"] = _MaestraInfo.TipoComprobante;
                iRow["Estado"] = !_MaestraInfo.Cancelado;
                iRow["Descargado"] = true;
                iRow["Importado"] = true;
                iRow["Resultado"] = "No Permitido";
                dtImported.Rows.Add(iRow);
            }
        }

        /// <summary>
        /// Parses gMaestraInfo.XML and looks for elements named numOrden anywhere in the document,
        /// taking the first one whose text is not blank. GetElementsByTagName matches the qualified
        /// name, so an element written with a prefix is not found. On success it writes the number
        /// and the CFDI's UUID into the instance passed in and returns that same instance. It
        /// returns null when the XML cannot be loaded, when no non-blank number exists, or on any
        /// other exception, such as a null gMaestraInfo.
        /// </summary>
        public CLS_AddendaNumOrden_Info GetAddendanumOrden(LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo gMaestraInfo, CLS_AddendaNumOrden_Info AddendaNumOrden)
        {
            try
            {
                string numOrden = string.Empty;
                string xml = gMaestraInfo.XML;

                XmlDocument doc = new XmlDocument();
                // A load failure returns null at once rather than reaching the outer catch; both
                // paths give the same result.
                try
                {
                    doc.LoadXml(xml);
                }
                catch (Exception)
                {
                    return null;
                }

                if (doc != null)
                {
                    if (doc.DocumentElement != null)
                    {
                        XmlNodeList nodeList = doc.GetElementsByTagName("numOrden");
                        // The loop stops at the first non-blank text. A blank match is simply
                        // overwritten by the next node.
                        foreach (XmlNode node in nodeList)
                        {
                            numOrden = node.InnerText;
                            if (!string.IsNullOrWhiteSpace(numOrden))
                            {
                                break;
                            }
                        }

                        // If the document loaded but no number was found, null is returned and the
                        // passed instance is left as it was.
                        if (!string.IsNullOrWhiteSpace(numOrden))
                        {
                            AddendaNumOrden.numOrden = numOrden;
                            AddendaNumOrden.UUID = gMaestraInfo.uuid;
                        }
                        else
                        {
                            return null;
                        }
                    }
                }
            }
            catch (Exception)
            {
                return null;
            }

            // Returns the filled instance, or the passed instance unchanged when the loaded
            // document has no root element.
            return AddendaNumOrden;
        }

        #endregion
    }
}

/*
 * Imports every XML file in the PathXMLs folder into in-memory satellite books, in batches of up
 * to 2000 files, and writes each batch to the database before starting the next. Each file is
 * validated and parsed with the 3.3 model, or with the 3.2 model for any other version. It is then
 * checked against stored UUIDs and turned into rows held by one CLS_SATProcess_DAL, whose per-book
 * counters double as row numbers. Payroll receipts get extra receipt rows, and a file with several
 * payrolls gets cloned master and voucher rows with suffixed UUIDs. A failing file has its new
 * rows trimmed away and is moved to an ERRORES_IMPORTAR subfolder, and every file gets a log row.
 * Catalog auto-import through UtilImport runs once after the last batch.
 */
using System;
using System.IO;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Services.Protocols;
using System.Collections.Generic;
using System.ServiceModel;
using static LORVAVEX.PROCNASA.GLOBAL;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.PROCNASA.BackgroundTask;
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Runs the whole bulk import and returns an empty string on success, or the message of an
        /// exception that escaped. Per-file failures are caught inside the file loop and recorded
        /// rather than returned. A non-empty result therefore means setup, a book lookup, a batch
        /// insert or the final catalog import threw.
        /// </summary>
        private string WS_ImportBulk()
        {
            // The outer try covers only work outside the per-file try: loading schemas and books,
            // listing the folder, the batch inserts and UtilImport.ImportData.
            try
            {

                // isMisatix is true when the configured license serial contains a fixed marker
                // string. It is handed to the DAL and to the gMaestraSAT BAL. It also decides
                // whether the AddendaNumOrdenSAT book is loaded, registered, reset and filled for
                // each file.
                bool isMisatix = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");

                // These three holders live across all files and batches. Each file replaces them
                // with what the Get calls return. When isMisatix is false, addendaNumOrden stays
                // this empty instance and is still passed to BuildDataSATBooks.
                CLS_AddendaNumOrden_Info addendaNumOrden = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info valesDeDespensa = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustibleInfo = new CLS_EstadoDeCuentaCombustibleInfo();


                // MssgGeneral is the status text of the running import and is updated at the start
                // of each phase.
                MssgGeneral = "Iniciando importación...";
                // objIoXML collects the rows of every satellite book for the current batch. It
                // holds the book ids, table names and per-book counters, and performs the batch
                // inserts at the end of each batch.
                CLS_SATProcess_DAL objIoXML = new CLS_SATProcess_DAL { IsMISATIX = isMisatix };
                CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                CLS_gMaestraSAT_BAL ogMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                // The BAL is told about isMisatix before it is used for schemas, version checks
                // and book initialisation.
                ogMaestraSAT_BAL.SetIsMisatix(isMisatix);
                CLS_gMaestraSAT_DAL ogMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
                CLS_CompaniaBAL oCompaniaBAL = new CLS_CompaniaBAL();

                // Company data, general configuration, default groupings and the company list are
                // loaded once. They are then given to every per-file CLS_IoXML_BAL instance, so a
                // long import does not query them per file.
                CLS_CompaniaInfo facturakInfo = oCompaniaBAL.GetCompaniaInfo();

                // ConfGeneralInfo is loaded here for setup and loaded again at the start of every
                // batch.
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                List<CLS_AgrupacionesInfo> AgrupacionesList = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();

                List<CLS_CompConInfo> CompanyList = new CLS_ComConBAL().GetEntityObjects();

                // Empty table schemas are fetched once for every book. A book name with "2"
                // supplies the schema that is later registered as that book's detail book, such as
                // gComprobanteSATDET and ValesDeDespensaSATDET. These DataTables are handed to
                // AddDTToProcess again at the start of every batch.
                DataTable dtMaestra = ogMaestraSAT_BAL.GetTableSchema("gMaestraSat", "1");
                DataTable dtFactura = ogMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "1");
                DataTable dtFacturaDetalle = ogMaestraSAT_BAL.GetTableSchema("gComprobanteSATENC", "2");
                DataTable dtImpuestoTra = ogMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable dtImpuestoRet = ogMaestraSAT_BAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                DataTable dtPagos = ogMaestraSAT_BAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable dtPagosDoctoRelacionado = ogMaestraSAT_BAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable dtPagosImpuestos = ogMaestraSAT_BAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable dtPagosTraslados = ogMaestraSAT_BAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable dtPagosRetenciones = ogMaestraSAT_BAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable dtBitacora = ogMaestraSAT_BAL.GetTableSchema("gBitacoraSAT", "1");
                DataTable dtRecibo = ogMaestraSAT_BAL.GetTableSchema("gRecibosSAT", "1");
                DataTable dtComercioExteriorSAT = ogMaestraSAT_BAL.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable dtComercioExteriorMercanciaSAT = ogMaestraSAT_BAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable dtMercanciaDescripcionEspecificaSAT = ogMaestraSAT_BAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable dtImpuestoProducto = ogMaestraSAT_BAL.GetTableSchema("Aud_ImpuestoProducto", "1");

                // The AddendaNumOrdenSAT schema is only loaded when isMisatix is set. Every later
                // use of dtAddendanumOrden is guarded by the same flag, so it stays null
                // otherwise.
                DataTable dtAddendanumOrden = null;
                if (isMisatix)
                {
                    dtAddendanumOrden = ogMaestraSAT_BAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                }

                DataTable dtValesDeDespensa = ogMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "1");
                DataTable dtValesDeDespensaDET = ogMaestraSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable dtEstadoDeCuentaCombustible = ogMaestraSAT_BAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                // Each book's metadata is looked up by name. Its id and header table name, plus
                // the detail table name where there is one, are copied onto objIoXML. The batch
                // inserts and the bookkeeping columns of every row use these values.
                MssgGeneral = "Obteniendo tablas para guardar...";
                CLS_Book book = new CLS_Book();
                CLS_BookInfo bookInfo = new CLS_BookInfo();

                //Recuperar información de las Books Satélite
                bookInfo = book.GetBook("gMaestraSat");
                // bookInfo is overwritten by each lookup, so each pair of assignments must
                // directly follow its own GetBook call.
                objIoXML.Cve_Maestra = bookInfo.Id;
                objIoXML.MaestraTableName = bookInfo.HeaderTableName;

                // The voucher book supplies both a header and a detail table name, matching the
                // two schemas loaded for gComprobanteSATENC.
                bookInfo = book.GetBook("gComprobanteSATENC");
                objIoXML.Cve_Comprobante = bookInfo.Id;
                objIoXML.ComprobanteTableName = bookInfo.HeaderTableName;
                objIoXML.ComprobanteDETTableName = bookInfo.DetailTableName;

                bookInfo = book.GetBook("Aud_ImpuestosTraslados");
                objIoXML.Cve_ImpuestoTras = bookInfo.Id;
                objIoXML.ImpuestoTrasTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("Aud_ImpuestosRetenciones");
                objIoXML.Cve_ImpuestoRet = bookInfo.Id;
                objIoXML.ImpuestoRetTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosPagoSAT");
                objIoXML.Cve_Pago = bookInfo.Id;
                objIoXML.PagoTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                objIoXML.Cve_PagoDocto = bookInfo.Id;
                objIoXML.PagoDoctoTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosImpuestosSAT");
                objIoXML.Cve_PagoImpuesto = bookInfo.Id;
                objIoXML.PagoImpuestoTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosTrasladoSAT");
                objIoXML.Cve_PagoTras = bookInfo.Id;
                objIoXML.PagoTrasTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComplementosPagosRetencionSAT");
                objIoXML.Cve_PagoRet = bookInfo.Id;
                objIoXML.PagoRetTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("gRecibosSAT");
                objIoXML.Cve_Recibo = bookInfo.Id;
                objIoXML.ReciboTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("gBitacoraSAT");
                objIoXML.Cve_Bitacora = bookInfo.Id;
                objIoXML.BitacoraTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComercioExteriorSAT");
                objIoXML.Cve_ComercioExteriorSAT = bookInfo.Id;
                objIoXML.ComercioExteriorSATTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("ComercioExteriorMercanciaSAT");
                objIoXML.Cve_ComercioExteriorMercanciaSAT = bookInfo.Id;
                objIoXML.ComercioExteriorMercanciaSATTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("MercanciaDescripcionEspecificaSAT");
                objIoXML.Cve_MercanciaDescripcionEspecificaSAT = bookInfo.Id;
                objIoXML.MercanciaDescripcionEspecificaSATTableName = bookInfo.HeaderTableName;

                bookInfo = book.GetBook("Aud_ImpuestoProducto");
                objIoXML.Cve_ImpuestoProducto = bookInfo.Id;
                objIoXML.ImpuestoProductoTableName = bookInfo.HeaderTableName;

                // The AddendaNumOrdenSAT id and table name are only set on objIoXML when isMisatix
                // is true, in step with its schema and registration.
                if (isMisatix)
                {
                    bookInfo = book.GetBook("AddendaNumOrdenSAT");
                    objIoXML.Cve_numOrden = bookInfo.Id;
                    objIoXML.numOrdenTableName = bookInfo.HeaderTableName;
                }

                // The header and the detail id of ValesDeDespensaSAT both come from the same book
                // record; only the header and detail table names differ.
                bookInfo = book.GetBook("ValesDeDespensaSAT");
                objIoXML.Cve_ValesDeDespensa = bookInfo.Id;
                objIoXML.ValesDeDespensaTableName = bookInfo.HeaderTableName;
                objIoXML.Cve_ValesDeDespensaDET = bookInfo.Id;
                objIoXML.ValesDeDespensaTableNameDET = bookInfo.DetailTableName;

                bookInfo = book.GetBook("EstadoDeCuentaCombustibleSAT");
                objIoXML.Cve_EstadoDeCuentaCombustible = bookInfo.Id;
                objIoXML.EstadoDeCuentaCombustibleTableName = bookInfo.HeaderTableName;

                // The request's auto-import flags are copied into class fields and into
                // UtilImport. UtilImport reads client, supplier, employee and product data from
                // each imported XML, and ImportData runs once after all batches.
                AutoImmportClient = WSSolicitudInfo.ImportClients;
                AutoImmportSupplier = WSSolicitudInfo.ImportSuppliers;
                AutoImmportTrabajador = WSSolicitudInfo.ImportEmployes;
                AutoImmportProduct = WSSolicitudInfo.ImportProducts;
                AutoImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct;
                AutoImportTrabajadorProduct = WSSolicitudInfo.ImportEmployesProduct;

                // With KeepFiles off, XML files that were imported or found to be duplicates are
                // deleted after processing. Files that failed for other reasons are always moved
                // to the error folder.
                bool resguardar = WSSolicitudInfo.KeepFiles;

                // UtilImport gets a fresh background callback and the company record. Its Import
                // flags decide later whether ReadXML is called for a file.
                UtilImport = new CLS_UtilImport
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = facturakInfo,
                    ImportClient = WSSolicitudInfo.ImportClients,
                    ImportProduct = WSSolicitudInfo.ImportProducts,
                    ImportSupplier = WSSolicitudInfo.ImportSuppliers,
                    ImportSupplierProduct = WSSolicitudInfo.ImportSuplierProduct,
                    ImportEmployee = WSSolicitudInfo.ImportEmployes,
                    ImportEmployeeConcept = WSSolicitudInfo.ImportEmployesProduct
                };

                MssgGeneral = "Cargando información de directorio...";
                // Obtener cada XML
                DirectoryInfo NameFile = new DirectoryInfo(PathXMLs);
                int NoOfFiles = NameFile.GetFiles("*.xml").Count();

                #region ArmandoBatch
                // Files are split into batches of at most 2000 paths. A batch closes when it
                // reaches 2000 or when the last counted file has been added. With 4500 files this
                // yields batches of 2000, 2000 and 500. With no files masterList stays empty, so
                // the batch loop is skipped.
                List<List<string>> masterList = new List<List<string>>();

                List<string> list = new List<string>();
                int count = 0;
                int totalCount = 0;

                // totalCount runs over all files while count restarts after each closed batch, so
                // both must advance for every path added.
                foreach (FileInfo item in NameFile.GetFiles("*.xml"))
                {
                    list.Add(item.FullName);
                    totalCount++;
                    count++;

                    // The second condition flushes the final, partly filled batch; without it the
                    // last files after the final multiple of 2000 would never be processed.
                    if (count == 2000 || totalCount == NoOfFiles)
                    {
                        masterList.Add(list);
                        list = new List<string>();
                        count = 0;
                    }
                }
                #endregion

                // ProgressAmount is the share of 100 that one file contributes, so 400 files give
                // 0.25 each. An empty folder uses a divisor of 1 instead of zero.
                ProgressAmount = ((double)100 / ((NoOfFiles > 0) ? NoOfFiles : 1));
                ProgressCounterBack = ProgressImport;

                // The result lists are recreated for every batch, so only the files of the batch
                // being processed are inserted and marked.
                List<string> importattionResultOk = new List<string>();
                List<string> importattionResultError = new List<string>();
                List<string> importattionResultError2 = new List<string>();
                List<string> importattionResultError3 = new List<string>();

                // Each batch is parsed into in-memory books and written to the database before the
                // next one starts, which caps the rows held at once at the output of 2000 files.
                foreach (var item in masterList)
                {
                    // InicializarBooksAdicionales runs with the shared BAL at the start of every
                    // batch, before the books of that batch are registered on objIoXML.
                    this.InicializarBooksAdicionales(ogMaestraSAT_BAL);

                    importattionResultOk = new List<string>();
                    importattionResultError = new List<string>();
                    importattionResultError2 = new List<string>();
                    importattionResultError3 = new List<string>();

                    MssgGeneral = "Estableciendo tablas... ";
                    // Cargar la información del direcotrio
                    objIoXML.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                    objIoXML.BooksList.Add(AddDTToProcess(dtMaestra, "gMaestraSat"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtFactura, "gComprobanteSATENC"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtFacturaDetalle, "gComprobanteSATDET"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtImpuestoTra, "Aud_ImpuestosTraslados"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtImpuestoRet, "Aud_ImpuestosRetenciones"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtPagos, "ComplementosPagosPago"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtPagosDoctoRelacionado, "ComplementosPagosDoctoRelacionado"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtPagosImpuestos, "ComplementosPagosImpuestos"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtPagosTraslados, "ComplementosPagosTraslado"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtPagosRetenciones, "ComplementosPagosRetencion"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtRecibo, "gRecibosSAT"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtBitacora, "gBitacoraSAT"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtComercioExteriorSAT, "ComercioExteriorSAT"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtComercioExteriorMercanciaSAT, "ComercioExteriorMercanciaSAT"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtMercanciaDescripcionEspecificaSAT, "MercanciaDescripcionEspecificaSAT"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtImpuestoProducto, "Aud_ImpuestoProducto"));

                    // The addenda book is registered only under isMisatix, so BooksList has one
                    // more entry in that mode and every later position shifts by one.
                    if (isMisatix) objIoXML.BooksList.Add(AddDTToProcess(dtAddendanumOrden, "AddendaNumOrdenSAT"));

                    objIoXML.BooksList.Add(AddDTToProcess(dtValesDeDespensa, "ValesDeDespensaSAT"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtValesDeDespensaDET, "ValesDeDespensaSATDET"));
                    objIoXML.BooksList.Add(AddDTToProcess(dtEstadoDeCuentaCombustible, "EstadoDeCuentaCombustibleSAT"));

                    // All per-book counters restart at zero for each batch. The payroll code
                    // addresses rows by position with them, for example Rows[IdMaestra - 1]. That
                    // relies on a row's position in its book matching the counter value it was
                    // created with.
                    objIoXML.IdMaestra = 0;
                    objIoXML.IdComprobante = 0;
                    objIoXML.IdImpuestoTras = 0;
                    objIoXML.IdImpuestoRet = 0;
                    objIoXML.IdPago = 0;
                    objIoXML.IdPagoDocto = 0;
                    objIoXML.IdPagoImpuesto = 0;
                    objIoXML.IdPagoRet = 0;
                    objIoXML.IdPagoTras = 0;
                    objIoXML.IdRecibo = 0;
                    objIoXML.IdBitacora = 0;
                    objIoXML.IdComercioExteriorSAT = 0;
                    objIoXML.IdComercioExteriorMercanciaSAT = 0;
                    objIoXML.IdMercanciaDescripcionEspecificaSAT = 0;
                    objIoXML.IdImpuestoProducto = 0;

                    if (isMisatix) objIoXML.IdnumOrden = 0;

                    objIoXML.IdValesDeDespensa = 0;
                    objIoXML.IdValesDeDespensaDET = 0;
                    objIoXML.IdEstadoDeCuentaCombustible = 0;

                    importattionResultOk = new List<string>();
                    importattionResultError = new List<string>();
                    importattionResultError3 = new List<string>();

                    MssgGeneral = "Leyendo los XMLs descargados...";
                    // The general configuration is loaded again per batch, so a change to the fuel
                    // statement setting takes effect from the next batch on.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();
                    // Every file of the batch goes through validation, parsing, the duplicate
                    // check, book building and file handling. A failure inside one file is caught
                    // and confined to that file.
                    foreach (String fileName in item)
                    {
                        // referenceState holds the id returned by the duplicate lookup. It stays 0
                        // unless a stored record matches, and it is later logged negated.
                        int referenceState = 0;
                        // ContFilesProcessed counts files across all batches and feeds the running
                        // number in the progress text.
                        ContFilesProcessed++;
                        string Mssg = string.Empty;
                        // deleteFile decides whether the finally block moves or deletes the file.
                        // It is cleared only when the listed file has disappeared.
                        bool deleteFile = true;
                        // Renglones y folios antes del archivo: si falla, se quita lo que alcanzó a agregar
                        int[] rowsBefore = objIoXML.BooksList.Select(x => x.DataContent.Rows.Count).ToArray();
                        // Only the master and voucher counters are saved here. The catch block
                        // sets them back to these values.
                        int idMaestraBefore = objIoXML.IdMaestra, idComprobanteBefore = objIoXML.IdComprobante;
                        try
                        {
                            // UUIDFile is the file name between the last backslash and the last
                            // dot. For C:\x\ABC.xml the last backslash is at index 4 and the dot
                            // at 8, so Substring(5, 3) gives ABC.
                            UUIDFile = fileName.Substring(fileName.LastIndexOf("\\") + 1, (fileName.LastIndexOf(".") - fileName.LastIndexOf("\\")) - 1);
                            // UUIDActivo starts as the file name so that errors raised before
                            // parsing are still reported against a key. It is replaced by the UUID
                            // read from the XML once parsing gets that far.
                            UUIDActivo = UUIDFile;
                            // The path came from the directory listing, so a missing file is
                            // reported as not downloaded. With deleteFile cleared it is neither
                            // moved nor deleted.
                            if (!File.Exists(fileName))
                            {
                                deleteFile = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            // The progress text reads "3 de 120 [UUID]", with the running count
                            // over all batches and the total file count.
                            MssgByXML = string.Format("{1} de {2} [{0}]", UUIDFile.ToUpper(), ContFilesProcessed, NoOfFiles);
                            IncrementProgress();

                            // A fresh log info and a null master info per file keep the previous
                            // file's data out of this file's log row. A file failing before
                            // parsing therefore logs an empty XML and the origin "Desconocido".
                            bitacoraInfo = new CLS_BitacoraInfo();
                            gMaestraInfo = null;
                            // A new CLS_IoXML_BAL is created for each file, and the tax, payment
                            // and foreign trade lists are read from that same instance after
                            // parsing. A shared instance would carry lists from one file into the
                            // next.
                            CLS_IoXML_BAL oCLS_IoXML_BAL = new CLS_IoXML_BAL();
                            oCLS_IoXML_BAL.FacturakInfo = facturakInfo;
                            oCLS_IoXML_BAL.GralConfig = ConfGeneralInfo;
                            oCLS_IoXML_BAL.AgrupacionesList = AgrupacionesList;
                            oCLS_IoXML_BAL.CompanyList = CompanyList;
                            #region Validar XML
                            // A file that fails IsValid skips all parsing and reaches the catch
                            // block through the "El XML no es válido." exception.
                            if (oCLS_IoXML_BAL.IsValid(fileName))
                            {
                                gMaestraInfo = new CLS_gMaestraInfo();
                                // The raw XML text is kept on gMaestraInfo. The version check, the
                                // complement readers, UtilImport.ReadXML and the XMLSAT column of
                                // the log all use it.
                                gMaestraInfo.XML = oCLS_IoXML_BAL.ReadTextFile(fileName, null);

                                // A base voucher object is created from the master info first,
                                // then completed by the version-specific builder below.
                                CLS_gComprobanteInfo ogComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, gMaestraInfo, 0);

                                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante ogComprobante = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante();
                                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante ogComprobante3_2 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                                // Only the exact string "3.3" takes the cfdv3_3 path; every other
                                // version string is loaded with the cfdv3_2 model.
                                string versionComprobante = ogMaestraSAT_BAL.GetVersionComprobante(gMaestraInfo.XML);
                                if (versionComprobante == "3.3")
                                {
                                    ogComprobante = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(fileName);

                                    // GetXMLInfo
                                    gMaestraInfo = oCLS_IoXML_BAL.GetXMLInfo3_3(gMaestraInfo, ogComprobante, bitacoraInfo);

                                    // The three Set calls run on the same BAL instance before its
                                    // tax lists are read for the books. SetImpuestoISH may replace
                                    // gMaestraInfo through its ref parameter. Only the 3.3 path
                                    // records local retentions.
                                    oCLS_IoXML_BAL.SetRetencionesLocales33(ogComprobante);

                                    oCLS_IoXML_BAL.SetImpuestoISH(ref gMaestraInfo, ogComprobante);

                                    oCLS_IoXML_BAL.SetTrasladosLocales33(ogComprobante);

                                    // CreategComprobanteObject
                                    ogComprobanteInfo = oCLS_IoXML_BAL.CreategComprobanteObject3_3(ogComprobanteInfo, ogComprobante, fileName);

                                    // From here on, results, errors and the duplicate check are
                                    // keyed by the UUID from the XML instead of the file name.
                                    UUIDActivo = gMaestraInfo.uuid;

                                    // addendaNumOrden is passed in and replaced by the returned
                                    // value only in isMisatix mode.
                                    if (isMisatix) addendaNumOrden = GetAddendanumOrden(gMaestraInfo, addendaNumOrden);

                                    // Food voucher complement data is read from the master info
                                    // for every file, regardless of version or configuration.
                                    valesDeDespensa = GetComplementoValesDeDespensa(gMaestraInfo);

                                    // The fuel statement complement is only read when the general
                                    // configuration enables it. A null result sets a flag on
                                    // objIoXML instead of failing the file.
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                        if (estadoDeCuentaCombustibleInfo == null)
                                        {
                                            objIoXML.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }
                                else
                                {
                                    // Any voucher that is not 3.3 is deserialized with the 3.2
                                    // model and goes through the matching 3.2 readers. Its ISH and
                                    // local transfer steps run in the same order as on the 3.3
                                    // path.
                                    ogComprobante3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(fileName);

                                    // GetXMLInfo
                                    gMaestraInfo = oCLS_IoXML_BAL.GetXMLInfo(gMaestraInfo, ogComprobante3_2, bitacoraInfo);

                                    oCLS_IoXML_BAL.SetImpuestoISH(ref gMaestraInfo, ogComprobante3_2);

                                    oCLS_IoXML_BAL.SetTrasladosLocales32(ogComprobante3_2);

                                    // CreategComprobanteObject
                                    ogComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(ogComprobanteInfo, ogComprobante3_2, fileName);

                                    UUIDActivo = gMaestraInfo.uuid;

                                    if (isMisatix) addendaNumOrden = GetAddendanumOrden(gMaestraInfo, addendaNumOrden);

                                    valesDeDespensa = GetComplementoValesDeDespensa(gMaestraInfo);

                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustibleInfo = GetEstadoDeCuentaCombustible(gMaestraInfo);
                                        if (estadoDeCuentaCombustibleInfo == null)
                                        {
                                            objIoXML.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }

                                // The file is added to the imported list before the duplicate
                                // check. Duplicates and later failures therefore appear there too
                                // and get their status through SetResultToImported.
                                AddRowToImported(gMaestraInfo);

                                //Implementar importación
                                referenceState = objIoXML.GetIdMaestra(UUIDActivo);
                                if (referenceState > 0) throw new Exception("El comprobante ya existe");
                                // The taxes, payments and foreign trade entries all come from the
                                // same BAL instance that parsed this file, after every Set call
                                // has run.
                                List<CLS_ImpuestosTrasladosInfo> traslados = oCLS_IoXML_BAL.GetImpuestosTrasladados();
                                List<CLS_ImpuestosRetencionesInfo> retenciones = oCLS_IoXML_BAL.GetImpuestosRetenidos();
                                List<CLS_PagoSATInfo> pagos = oCLS_IoXML_BAL.GetPagos();
                                List<CLS_ComercioExteriorSATInfo> comercioExterior = oCLS_IoXML_BAL.GetComercioExteriorList();

                                // Si los pagos son 0 se construyen solo los libros de la factura
                                if (pagos.Count == 0)
                                {
                                    // Without payments the books are built once with the empty
                                    // payment list. Any error text returned by BuildDataSATBooks
                                    // is raised as an exception, so the rollback removes what the
                                    // build added.
                                    string errorMesg = objIoXML.BuildDataSATBooks(gMaestraInfo, ogComprobanteInfo, traslados, retenciones, pagos, comercioExterior, addendaNumOrden, valesDeDespensa, estadoDeCuentaCombustibleInfo);
                                    if (!string.IsNullOrEmpty(errorMesg)) throw new Exception(errorMesg);
                                }
                                else
                                {
                                    // UUID keeps the original value, because gMaestraInfo.uuid is
                                    // overwritten for every payment after the first.
                                    string UUID = gMaestraInfo.uuid;

                                    // Cada Pago se procesará como una factura individual
                                    for (int i = 0; i < pagos.Count; i++)
                                    {
                                        // The same taxes, foreign trade entries and complements
                                        // are passed with every payment; only the one-item payment
                                        // list and the UUID change between calls.
                                        List<CLS_PagoSATInfo> pagosInfo = new List<CLS_PagoSATInfo>();

                                        pagosInfo.Add(pagos[i]);

                                        // The first payment keeps the original UUID and later ones
                                        // get their index appended. A file with UUID U and three
                                        // payments is built as U, U-1 and U-2. gMaestraInfo.uuid
                                        // keeps the last suffix after the loop, and the payroll
                                        // block and the log row see that value.
                                        if (i > 0)
                                        {
                                            // Both the master info and the voucher object get the
                                            // suffixed UUID, so the two books stay in step for
                                            // each payment.
                                            gMaestraInfo.uuid = string.Format("{0}-{1}", UUID, i.ToString());
                                            ogComprobanteInfo.UUID = string.Format("{0}-{1}", UUID, i.ToString());
                                        }

                                        // Se construyen todos los libros satélite
                                        string errorMesg = objIoXML.BuildDataSATBooks(gMaestraInfo, ogComprobanteInfo, traslados, retenciones, pagosInfo, comercioExterior, addendaNumOrden, valesDeDespensa, estadoDeCuentaCombustibleInfo);
                                        // An error on any payment aborts the whole file, and the
                                        // rollback also removes the rows built for earlier
                                        // payments.
                                        if (!string.IsNullOrEmpty(errorMesg)) throw new Exception(errorMesg);
                                    }
                                }
                                // Finalizó implementación



                                //-------------------------------------RECIBO------------------------
                                if (gMaestraInfo.Origen == "Recibos de Nómina")
                                {
                                    CLS_ReciboSAT_BAL oReciboSATBAL = new CLS_ReciboSAT_BAL();
                                    // The receipt BAL works with a 3.2 voucher, so a 3.3 voucher
                                    // is copied field by field into a 3.2 object. The receiver
                                    // gets an empty address, and the 3.3 unit key is used as the
                                    // unit.
                                    LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante Cfdi = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();

                                    if (versionComprobante == "3.3")
                                    {
                                        // Complement nodes are carried over unchanged from the 3.3
                                        // voucher.
                                        Cfdi.Complemento = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteComplemento()
                                        {
                                            Any = ogComprobante.Complemento.Any
                                        };
                                        Cfdi.Emisor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor
                                        {
                                            rfc = ogComprobante.Emisor.Rfc,
                                            nombre = ogComprobante.Emisor.Nombre
                                        };
                                        Cfdi.Receptor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor
                                        {
                                            rfc = ogComprobante.Receptor.Rfc,
                                            nombre = ogComprobante.Receptor.Nombre,
                                            Domicilio = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion()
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
                                        Cfdi.serie = ogComprobante.Serie;
                                        Cfdi.folio = ogComprobante.Folio;
                                        Cfdi.Moneda = ogComprobante.Moneda;
                                        // TipoCambio is a string in the 3.2 model, so the 3.3
                                        // value is converted with ToString.
                                        Cfdi.TipoCambio = ogComprobante.TipoCambio.ToString();
                                        Cfdi.metodoDePago = ogComprobante.MetodoPago;
                                        Cfdi.condicionesDePago = ogComprobante.CondicionesDePago;
                                        Cfdi.formaDePago = ogComprobante.FormaPago;
                                        Cfdi.subTotal = ogComprobante.SubTotal;
                                        Cfdi.total = ogComprobante.Total;
                                        Cfdi.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                        foreach (var concepto33 in ogComprobante.Conceptos)
                                        {
                                            LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto oComprobanteConcepto = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                            oComprobanteConcepto.cantidad = concepto33.Cantidad;
                                            oComprobanteConcepto.descripcion = concepto33.Descripcion;
                                            oComprobanteConcepto.importe = concepto33.Importe;
                                            oComprobanteConcepto.noIdentificacion = concepto33.NoIdentificacion;
                                            oComprobanteConcepto.unidad = concepto33.ClaveUnidad;
                                            oComprobanteConcepto.valorUnitario = concepto33.ValorUnitario;
                                            Cfdi.Conceptos.Add(oComprobanteConcepto);
                                        }
                                        // The first concept's description is written later as
                                        // TipoNominaSAT on the master row of every payroll dataset
                                        // of this file.
                                        Cfdi.Conceptos[0].descripcion = ogComprobante.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        // A 3.2 voucher is passed to the receipt BAL exactly as it
                                        // was loaded.
                                        Cfdi = ogComprobante3_2;
                                    }

                                    // The payroll data comes from the file itself: ReadXml turns
                                    // its elements into tables, and the Nomina table must have a
                                    // Version column. A first-row version of "1.2" selects the 1.2
                                    // reader and any other value the 1.1 reader. With no Nomina
                                    // table, no rows or no Version column, the list stays empty
                                    // and no receipt rows are written.
                                    List<CLS_BookDataset> cfdi_BookDataset_List = new List<CLS_BookDataset>();
                                    string version = "";
                                    DataSet dsCfdi = new DataSet();
                                    dsCfdi.ReadXml(fileName);
                                    if (dsCfdi != null && dsCfdi.Tables.Contains("Nomina") && dsCfdi.Tables["Nomina"].Rows.Count > 0)
                                    {
                                        if (dsCfdi.Tables["Nomina"].Columns.Contains("Version"))
                                        {
                                            if (dsCfdi.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                            {
                                                version = "1.2";
                                                // Both readers get the file path, the voucher in 3.2
                                                // form and the current UUID, which after a split
                                                // carries the last payment suffix.
                                                cfdi_BookDataset_List = oReciboSATBAL.GetNomina12BookDataSet_List(fileName, Cfdi, gMaestraInfo.uuid);
                                            }
                                            else
                                            {
                                                version = "1.1";
                                                cfdi_BookDataset_List = oReciboSATBAL.GetNominaBookDataSet_List(fileName, Cfdi, gMaestraInfo.uuid);
                                            }
                                        }
                                    }

                                    // Each dataset is one payroll within the file, and cont
                                    // numbers them. The first (cont 0) uses the master and voucher
                                    // rows already built for the file; later ones get cloned rows.
                                    if (cfdi_BookDataset_List.Count > 0)
                                    {
                                        int cont = 0;
                                        foreach (var cfdi_BookDataset in cfdi_BookDataset_List)
                                        {
                                            string versionLocal = version;
                                            // For later payrolls, the dash-free UUID inside
                                            // ClaveNominaSAT gets the payroll number appended.
                                            // With UUID AB-CD and cont 2, ABCD becomes ABCD2.
                                            string ClaveNominaSAT = cfdi_BookDataset.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value ? cfdi_BookDataset.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                            if (cont > 0) ClaveNominaSAT = ClaveNominaSAT.Replace(gMaestraInfo.uuid.Replace("-", ""), string.Format("{0}{1}", gMaestraInfo.uuid.Replace("-", ""), cont.ToString()));
                                            // Header values are read from the first header row
                                            // only. A null payment date becomes an empty string,
                                            // and null amounts become 0.
                                            string FechaPagoSAT = cfdi_BookDataset.HeaderTable.Rows[0]["FechaPagoSAT"] != DBNull.Value ? Convert.ToDateTime(cfdi_BookDataset.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                                            string PeriodicidadPagoSAT = cfdi_BookDataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value ? cfdi_BookDataset.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                            double Totalsat = cfdi_BookDataset.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value ? Convert.ToDouble(cfdi_BookDataset.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0;
                                            double Subtotalsat = cfdi_BookDataset.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value ? Convert.ToDouble(cfdi_BookDataset.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0;
                                            // The discount is subtotal minus total: a subtotal of
                                            // 10000 and a total of 8500 give 1500.
                                            double DescuentoSAT = Subtotalsat - Totalsat;
                                            // One receipt row is written per header row. Its
                                            // NUM_DOC is IdRecibo, which grows by one per row
                                            // across the whole batch.
                                            foreach (DataRow row in cfdi_BookDataset.HeaderTable.Rows)
                                            {
                                                DataRow dtrRow = dtRecibo.NewRow();
                                                // Fixed bookkeeping columns tie the receipt to the
                                                // receipt and voucher books and record the creating
                                                // user, with NUMDOCPADRE and BLQPADRE set to 0.
                                                dtrRow["NUM_DOC"] = objIoXML.IdRecibo;
                                                dtrRow["CVE_BLOQ"] = objIoXML.Cve_Recibo;
                                                dtrRow["ComprobanteBookIdSAT"] = objIoXML.Cve_Comprobante;
                                                // FHA_ALTA is the current time as text in yyyy-MM-dd
                                                // H:mm:ss form, the same format used for every
                                                // timestamp written by the import.
                                                dtrRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                dtrRow["USUARIO"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
                                                dtrRow["NUMDOCPADRE"] = 0;
                                                dtrRow["BLQPADRE"] = 0;
                                                dtrRow["CONT_ENC"] = 1;
                                                dtrRow["ClaveNominaSAT"] = ClaveNominaSAT;
                                                // For the first payroll this points at the voucher
                                                // row just built, IdComprobante - 1. For later
                                                // payrolls IdComprobante is used as is, which is the
                                                // number the cloned voucher row below is about to
                                                // take.
                                                dtrRow["ComprobanteIdSAT"] = objIoXML.IdComprobante - (cont == 0 ? 1 : 0);
                                                // Each field is copied only when the dataset has
                                                // that column, otherwise DBNull is stored. Datasets
                                                // from either payroll version can therefore fill the
                                                // same receipt schema without a missing-column
                                                // exception.
                                                dtrRow["TipoNominaSAT"] = row.Table.Columns.Contains("TipoNominaSAT") ? row["TipoNominaSAT"] : DBNull.Value;
                                                dtrRow["EmisorCurpSAT"] = row.Table.Columns.Contains("EmisorCurpSAT") ? row["EmisorCurpSAT"] : DBNull.Value;
                                                dtrRow["SindicalizadoSAT"] = row.Table.Columns.Contains("SindicalizadoSAT") ? row["SindicalizadoSAT"] : DBNull.Value;
                                                dtrRow["ClaveEntFedSAT"] = row.Table.Columns.Contains("ClaveEntFedSAT") ? row["ClaveEntFedSAT"] : DBNull.Value;
                                                dtrRow["SubRFCLaboraSAT"] = row.Table.Columns.Contains("SubRFCLaboraSAT") ? row["SubRFCLaboraSAT"] : DBNull.Value;
                                                dtrRow["TipoOtroPagoSAT"] = row.Table.Columns.Contains("TipoOtroPagoSAT") ? row["TipoOtroPagoSAT"] : DBNull.Value;
                                                dtrRow["OtroPagoClaveSAT"] = row.Table.Columns.Contains("OtroPagoClaveSAT") ? row["OtroPagoClaveSAT"] : DBNull.Value;
                                                dtrRow["VersionSAT"] = row.Table.Columns.Contains("VersionSAT") ? row["VersionSAT"] : DBNull.Value;
                                                dtrRow["Series_FoliosSAT"] = row.Table.Columns.Contains("Series_FoliosSAT") ? row["Series_FoliosSAT"] : DBNull.Value;
                                                dtrRow["ConceptoPagoSAT"] = row.Table.Columns.Contains("ConceptoPagoSAT") ? row["ConceptoPagoSAT"] : DBNull.Value;
                                                dtrRow["FormaPagoSAT"] = row.Table.Columns.Contains("FormaPagoSAT") ? row["FormaPagoSAT"] : DBNull.Value;
                                                dtrRow["CondicionesDePagoSAT"] = row.Table.Columns.Contains("CondicionesDePagoSAT") ? row["CondicionesDePagoSAT"] : DBNull.Value;
                                                dtrRow["MetodoPagoSAT"] = row.Table.Columns.Contains("MetodoPagoSAT") ? row["MetodoPagoSAT"] : DBNull.Value;
                                                dtrRow["ErrorMessageSAT"] = row.Table.Columns.Contains("ErrorMessageSAT") ? row["ErrorMessageSAT"] : DBNull.Value;
                                                dtrRow["NoInteriorSAT"] = row.Table.Columns.Contains("NoInteriorSAT") ? row["NoInteriorSAT"] : DBNull.Value;
                                                dtrRow["IdOperationSAT"] = row.Table.Columns.Contains("IdOperationSAT") ? row["IdOperationSAT"] : DBNull.Value;
                                                dtrRow["FolioSAT"] = row.Table.Columns.Contains("FolioSAT") ? row["FolioSAT"] : DBNull.Value;
                                                dtrRow["TipoRegimenSAT"] = row.Table.Columns.Contains("TipoRegimenSAT") ? row["TipoRegimenSAT"] : DBNull.Value;
                                                dtrRow["TipoPercepcion_DeduccionSAT"] = row.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? row["TipoPercepcion_DeduccionSAT"] : DBNull.Value;
                                                dtrRow["TipoMovimientoSAT"] = row.Table.Columns.Contains("TipoMovimientoSAT") ? row["TipoMovimientoSAT"] : DBNull.Value;
                                                dtrRow["TipoJornadaSAT"] = row.Table.Columns.Contains("TipoJornadaSAT") ? row["TipoJornadaSAT"] : DBNull.Value;
                                                dtrRow["TipoHorasExtraSAT"] = row.Table.Columns.Contains("TipoHorasExtraSAT") ? row["TipoHorasExtraSAT"] : DBNull.Value;
                                                dtrRow["TipoContratoSAT"] = row.Table.Columns.Contains("TipoContratoSAT") ? row["TipoContratoSAT"] : DBNull.Value;
                                                dtrRow["SucursalSAT"] = row.Table.Columns.Contains("SucursalSAT") ? row["SucursalSAT"] : DBNull.Value;
                                                dtrRow["SerieSAT"] = row.Table.Columns.Contains("SerieSAT") ? row["SerieSAT"] : DBNull.Value;
                                                dtrRow["RiesgoPuestoSAT"] = row.Table.Columns.Contains("RiesgoPuestoSAT") ? row["RiesgoPuestoSAT"] : DBNull.Value;
                                                dtrRow["RFCSAT"] = row.Table.Columns.Contains("RFCSAT") ? row["RFCSAT"] : DBNull.Value;
                                                dtrRow["RegistroPatronalSAT"] = row.Table.Columns.Contains("RegistroPatronalSAT") ? row["RegistroPatronalSAT"] : DBNull.Value;
                                                dtrRow["RfcPatronOrigenSAT"] = row.Table.Columns.Contains("RfcPatronOrigenSAT") ? row["RfcPatronOrigenSAT"] : DBNull.Value;
                                                dtrRow["ReferenciaSAT"] = row.Table.Columns.Contains("ReferenciaSAT") ? row["ReferenciaSAT"] : DBNull.Value;
                                                dtrRow["RazonSocialSAT"] = row.Table.Columns.Contains("RazonSocialSAT") ? row["RazonSocialSAT"] : DBNull.Value;
                                                dtrRow["PuestoSAT"] = row.Table.Columns.Contains("PuestoSAT") ? row["PuestoSAT"] : DBNull.Value;
                                                dtrRow["PeriodicidadPagoSAT"] = row.Table.Columns.Contains("PeriodicidadPagoSAT") ? row["PeriodicidadPagoSAT"] : DBNull.Value;
                                                dtrRow["PaisSAT"] = row.Table.Columns.Contains("PaisSAT") ? row["PaisSAT"] : DBNull.Value;
                                                dtrRow["NumSeguridadSocialSAT"] = row.Table.Columns.Contains("NumSeguridadSocialSAT") ? row["NumSeguridadSocialSAT"] : DBNull.Value;
                                                dtrRow["NumEmpleadoSAT"] = row.Table.Columns.Contains("NumEmpleadoSAT") ? row["NumEmpleadoSAT"] : DBNull.Value;
                                                dtrRow["NoExteriorSAT"] = row.Table.Columns.Contains("NoExteriorSAT") ? row["NoExteriorSAT"] : DBNull.Value;
                                                dtrRow["NoControlSAT"] = row.Table.Columns.Contains("NoControlSAT") ? row["NoControlSAT"] : DBNull.Value;
                                                dtrRow["MunicipioSAT"] = row.Table.Columns.Contains("MunicipioSAT") ? row["MunicipioSAT"] : DBNull.Value;
                                                dtrRow["MonedaSAT"] = row.Table.Columns.Contains("MonedaSAT") ? row["MonedaSAT"] : DBNull.Value;
                                                dtrRow["LocalidadSAT"] = row.Table.Columns.Contains("LocalidadSAT") ? row["LocalidadSAT"] : DBNull.Value;
                                                dtrRow["EstadoSAT"] = row.Table.Columns.Contains("EstadoSAT") ? row["EstadoSAT"] : DBNull.Value;
                                                dtrRow["EmailSAT"] = row.Table.Columns.Contains("EmailSAT") ? row["EmailSAT"] : DBNull.Value;
                                                dtrRow["DepartamentoSAT"] = row.Table.Columns.Contains("DepartamentoSAT") ? row["DepartamentoSAT"] : DBNull.Value;
                                                dtrRow["CURPSAT"] = row.Table.Columns.Contains("CURPSAT") ? row["CURPSAT"] : DBNull.Value;
                                                dtrRow["ConceptoSAT"] = row.Table.Columns.Contains("ConceptoSAT") ? row["ConceptoSAT"] : DBNull.Value;
                                                dtrRow["ColoniaSAT"] = row.Table.Columns.Contains("ColoniaSAT") ? row["ColoniaSAT"] : DBNull.Value;
                                                dtrRow["CodigoPostalSAT"] = row.Table.Columns.Contains("CodigoPostalSAT") ? row["CodigoPostalSAT"] : DBNull.Value;
                                                dtrRow["ClaveSAT"] = row.Table.Columns.Contains("ClaveSAT") ? row["ClaveSAT"] : DBNull.Value;
                                                dtrRow["CLABESAT"] = row.Table.Columns.Contains("CLABESAT") ? row["CLABESAT"] : DBNull.Value;
                                                dtrRow["CalleSAT"] = row.Table.Columns.Contains("CalleSAT") ? row["CalleSAT"] : DBNull.Value;
                                                dtrRow["BancoSAT"] = row.Table.Columns.Contains("BancoSAT") ? row["BancoSAT"] : DBNull.Value;
                                                dtrRow["CuentaBancariaSAT"] = row.Table.Columns.Contains("CuentaBancariaSAT") ? row["CuentaBancariaSAT"] : DBNull.Value;
                                                dtrRow["AntiguedadSAT"] = row.Table.Columns.Contains("AntiguedadSAT") ? row["AntiguedadSAT"] : DBNull.Value;
                                                dtrRow["OrigenRecursoSAT"] = row.Table.Columns.Contains("OrigenRecursoSAT") ? row["OrigenRecursoSAT"] : DBNull.Value;
                                                dtrRow["OtroPagoConceptoSAT"] = row.Table.Columns.Contains("OtroPagoConceptoSAT") ? row["OtroPagoConceptoSAT"] : DBNull.Value;
                                                dtrRow["FechaPagoSAT"] = row.Table.Columns.Contains("FechaPagoSAT") ? row["FechaPagoSAT"] : DBNull.Value;
                                                dtrRow["FechaInicioRelLaboralSAT"] = row.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? row["FechaInicioRelLaboralSAT"] : DBNull.Value;
                                                // A present start-of-employment date is reformatted
                                                // to yyyy-MM-dd H:mm:ss; the other date columns are
                                                // copied as read.
                                                if (dtrRow["FechaInicioRelLaboralSAT"] != DBNull.Value) dtrRow["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(row["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                dtrRow["FechaInicialPagoSAT"] = row.Table.Columns.Contains("FechaInicialPagoSAT") ? row["FechaInicialPagoSAT"] : DBNull.Value;
                                                dtrRow["FechaFinalPagoSAT"] = row.Table.Columns.Contains("FechaFinalPagoSAT") ? row["FechaFinalPagoSAT"] : DBNull.Value;
                                                dtrRow["IsInZalrevikSAT"] = row.Table.Columns.Contains("IsInZalrevikSAT") ? row["IsInZalrevikSAT"] : DBNull.Value;
                                                dtrRow["IsCanceledSAT"] = row.Table.Columns.Contains("IsCanceledSAT") ? row["IsCanceledSAT"] : DBNull.Value;
                                                dtrRow["IdBitacoraSAT"] = row.Table.Columns.Contains("IdBitacoraSAT") ? row["IdBitacoraSAT"] : DBNull.Value;
                                                dtrRow["ProcesadoSAT"] = row.Table.Columns.Contains("ProcesadoSAT") ? row["ProcesadoSAT"] : DBNull.Value;
                                                dtrRow["TotalSAT"] = row.Table.Columns.Contains("TotalSAT") ? row["TotalSAT"] : DBNull.Value;
                                                dtrRow["TipoIncapacidadSAT"] = row.Table.Columns.Contains("TipoIncapacidadSAT") ? row["TipoIncapacidadSAT"] : DBNull.Value;
                                                dtrRow["TipodeCambioSAT"] = row.Table.Columns.Contains("TipodeCambioSAT") ? row["TipodeCambioSAT"] : DBNull.Value;
                                                dtrRow["SubtotalSAT"] = row.Table.Columns.Contains("SubtotalSAT") ? row["SubtotalSAT"] : DBNull.Value;
                                                dtrRow["SalarioDiarioIntegradoSAT"] = row.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? row["SalarioDiarioIntegradoSAT"] : DBNull.Value;
                                                dtrRow["SalarioBaseCotAporSAT"] = row.Table.Columns.Contains("SalarioBaseCotAporSAT") ? row["SalarioBaseCotAporSAT"] : DBNull.Value;
                                                dtrRow["NumDiasPagadosSAT"] = row.Table.Columns.Contains("NumDiasPagadosSAT") ? row["NumDiasPagadosSAT"] : DBNull.Value;
                                                dtrRow["IVAImporteSAT"] = row.Table.Columns.Contains("IVAImporteSAT") ? row["IVAImporteSAT"] : DBNull.Value;
                                                dtrRow["ImportePagadoHorasExtraSAT"] = row.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? row["ImportePagadoHorasExtraSAT"] : DBNull.Value;
                                                dtrRow["ImporteGravadoSAT"] = row.Table.Columns.Contains("ImporteGravadoSAT") ? row["ImporteGravadoSAT"] : DBNull.Value;
                                                dtrRow["ImporteExentoSAT"] = row.Table.Columns.Contains("ImporteExentoSAT") ? row["ImporteExentoSAT"] : DBNull.Value;
                                                dtrRow["HorasExtraSAT"] = row.Table.Columns.Contains("HorasExtraSAT") ? row["HorasExtraSAT"] : DBNull.Value;
                                                dtrRow["DiasIncapacidadSAT"] = row.Table.Columns.Contains("DiasIncapacidadSAT") ? row["DiasIncapacidadSAT"] : DBNull.Value;
                                                dtrRow["DiasHorasExtraSAT"] = row.Table.Columns.Contains("DiasHorasExtraSAT") ? row["DiasHorasExtraSAT"] : DBNull.Value;
                                                dtrRow["DescuentoIncapacidadSAT"] = row.Table.Columns.Contains("DescuentoIncapacidadSAT") ? row["DescuentoIncapacidadSAT"] : DBNull.Value;
                                                dtrRow["MontoRecursoPropioSAT"] = row.Table.Columns.Contains("MontoRecursoPropioSAT") ? row["MontoRecursoPropioSAT"] : DBNull.Value;
                                                dtrRow["SubPorcentajeTiempoSAT"] = row.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? row["SubPorcentajeTiempoSAT"] : DBNull.Value;
                                                dtrRow["AccionValorMercadoSAT"] = row.Table.Columns.Contains("AccionValorMercadoSAT") ? row["AccionValorMercadoSAT"] : DBNull.Value;
                                                dtrRow["AccionPrecioAlOtorgarseSAT"] = row.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? row["AccionPrecioAlOtorgarseSAT"] : DBNull.Value;
                                                dtrRow["JubTotalPagadoSAT"] = row.Table.Columns.Contains("JubTotalPagadoSAT") ? row["JubTotalPagadoSAT"] : DBNull.Value;
                                                dtrRow["JubTotalParcialidadSAT"] = row.Table.Columns.Contains("JubTotalParcialidadSAT") ? row["JubTotalParcialidadSAT"] : DBNull.Value;
                                                dtrRow["JubMontoDiarioSAT"] = row.Table.Columns.Contains("JubMontoDiarioSAT") ? row["JubMontoDiarioSAT"] : DBNull.Value;
                                                dtrRow["JubIngresoAcumulableSAT"] = row.Table.Columns.Contains("JubIngresoAcumulableSAT") ? row["JubIngresoAcumulableSAT"] : DBNull.Value;
                                                dtrRow["JubIngresoNoAcumulableSAT"] = row.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? row["JubIngresoNoAcumulableSAT"] : DBNull.Value;
                                                dtrRow["SepTotalPagadoSAT"] = row.Table.Columns.Contains("SepTotalPagadoSAT") ? row["SepTotalPagadoSAT"] : DBNull.Value;
                                                dtrRow["SepNumAniosServicioSAT"] = row.Table.Columns.Contains("SepNumAniosServicioSAT") ? row["SepNumAniosServicioSAT"] : DBNull.Value;
                                                dtrRow["SepUltimoSueldoMensOrdSAT"] = row.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? row["SepUltimoSueldoMensOrdSAT"] : DBNull.Value;
                                                dtrRow["SepIngresoAcumulableSAT"] = row.Table.Columns.Contains("SepIngresoAcumulableSAT") ? row["SepIngresoAcumulableSAT"] : DBNull.Value;
                                                dtrRow["SepIngresoNoAcumulableSAT"] = row.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? row["SepIngresoNoAcumulableSAT"] : DBNull.Value;
                                                dtrRow["OtroPagoImporteSAT"] = row.Table.Columns.Contains("OtroPagoImporteSAT") ? row["OtroPagoImporteSAT"] : DBNull.Value;
                                                dtrRow["OtroPagoSubsidioCausadoSAT"] = row.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? row["OtroPagoSubsidioCausadoSAT"] : DBNull.Value;
                                                dtrRow["CompensacionSaldoAFavorSAT"] = row.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? row["CompensacionSaldoAFavorSAT"] : DBNull.Value;
                                                dtrRow["CompensacionAnioSAT"] = row.Table.Columns.Contains("CompensacionAnioSAT") ? row["CompensacionAnioSAT"] : DBNull.Value;
                                                dtrRow["CompensacionRemanenteSalFavSAT"] = row.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? row["CompensacionRemanenteSalFavSAT"] : DBNull.Value;
                                                dtrRow["DeduccionImporteSAT"] = row.Table.Columns.Contains("DeduccionImporteSAT") ? row["DeduccionImporteSAT"] : DBNull.Value;
                                                dtrRow["ImporteMonetarioSAT"] = row.Table.Columns.Contains("ImporteMonetarioSAT") ? row["ImporteMonetarioSAT"] : DBNull.Value;
                                                // Receipt rows are added straight to dtRecibo, the
                                                // schema table loaded at the start, rather than
                                                // through a BooksList lookup.
                                                dtRecibo.Rows.Add(dtrRow);
                                                // IdRecibo advances per receipt row and is part of
                                                // the counters reset at the start of each batch.
                                                objIoXML.IdRecibo++;
                                            }
                                            // Later payrolls get their own master, voucher and
                                            // detail rows, derived from the rows last built. Each
                                            // extra payroll of the file is therefore stored as a
                                            // separate voucher with its own suffixed UUID.
                                            if (cont > 0)
                                            {
                                                //Se insertan los registros en la Maestra, en el Comprobante y en la partida de cada uno de las Nominas que no son la Nómina Maestra:
                                                //Maestra
                                                objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent, objIoXML.IdMaestra - 1));
                                                objIoXML.IdMaestra++;
                                                //Comprobante
                                                objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent, objIoXML.IdComprobante - 1));
                                                //Partidas
                                                DataRow[] detalleRows = objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Select(String.Format("NUM_DOC={0}", objIoXML.IdComprobante - 1));
                                                foreach (DataRow detalleRow in detalleRows)
                                                {
                                                    DataRow detalle = objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                    // Every column is copied, including NUM_DOC, which
                                                    // is overwritten right after the copy is added.
                                                    foreach (DataColumn column in objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns) detalle[column.ColumnName] = detalleRow[column.ColumnName];
                                                    objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(detalle);
                                                    objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                    objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = objIoXML.IdComprobante;
                                                    objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                }
                                                // After the counter advances, Rows[IdComprobante -
                                                // 1] is the cloned voucher row. It is linked to the
                                                // new master row and given the suffixed UUID, for
                                                // example AB-CD-1 for the second payroll.
                                                objIoXML.IdComprobante++;
                                                objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1].BeginEdit();
                                                objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1]["IdgMaestraSAT"] = objIoXML.IdMaestra - 1;
                                                objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1]["UUIDSAT"] = string.Format("{0}-{1}", gMaestraInfo.uuid, cont.ToString());
                                                objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1].EndEdit();
                                            }
                                            // The master row for this payroll receives the payroll
                                            // key, type, payment date, periodicity and amounts.
                                            // That is the row built for the file when cont is 0,
                                            // or the clone just added otherwise. Its UUID is only
                                            // overwritten for later payrolls.
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1].BeginEdit();
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["ClaveNominaSAT"] = ClaveNominaSAT;
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["TipoNominaSAT"] = Cfdi.Conceptos[0].descripcion;
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["FechaPagoSAT"] = FechaPagoSAT;
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["PeriodicidadPagoSAT"] = PeriodicidadPagoSAT;
                                            if (cont > 0) objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["UUIDSAT"] = string.Format("{0}-{1}", gMaestraInfo.uuid, cont.ToString());
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["TotalSAT"] = Totalsat;
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["SubtotalSAT"] = Subtotalsat;
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1]["DescuentoSAT"] = DescuentoSAT;
                                            objIoXML.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[objIoXML.IdMaestra - 1].EndEdit();
                                            // The matching voucher row gets the same total,
                                            // subtotal and discount as the master row.
                                            objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1].BeginEdit();
                                            objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1]["TotalSAT"] = Totalsat;
                                            objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1]["SubtotalSAT"] = Subtotalsat;
                                            objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1]["DescuentoSAT"] = DescuentoSAT;
                                            objIoXML.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[objIoXML.IdComprobante - 1].EndEdit();
                                            // cont advances once per payroll dataset, so suffixes
                                            // run 1, 2 and so on for the second, third and later
                                            // payrolls.
                                            cont += 1;
                                        }
                                    }
                                }
                                //-------------------------------------FIN RECIBO-----------------------

                                if (!string.IsNullOrEmpty(gMaestraInfo.XML) && (UtilImport.ImportClient || UtilImport.ImportProduct || UtilImport.ImportSupplier || UtilImport.ImportSupplierProduct || UtilImport.ImportEmployee || UtilImport.ImportEmployeeConcept)) UtilImport.ReadXML(gMaestraInfo.XML, 0);

                                // A file counts as imported only after book building, the payroll
                                // rows and the UtilImport read all finished without an exception.
                                importattionResultOk.Add(UUIDActivo);
                            }
                            else
                            {
                                // An invalid file gets a fixed message and goes through the same
                                // rollback and error handling as any other failure.
                                throw new Exception("El XML no es válido.");
                            }

                            #endregion
                        }
                        catch (Exception ex)
                        {
                            // The message is kept for the finally block and the active UUID is
                            // recorded as an error. Every book is then cut back to the row count
                            // it had before this file, by removing rows at that position until the
                            // count matches.
                            Mssg = ex.Message;
                            importattionResultError.Add(UUIDActivo);
                            for (int b = 0; b < rowsBefore.Length; b++)
                                while (objIoXML.BooksList[b].DataContent.Rows.Count > rowsBefore[b]) objIoXML.BooksList[b].DataContent.Rows.RemoveAt(rowsBefore[b]);
                            // Restoring the master and voucher counters makes the next file's rows
                            // reuse the numbers of the rows just removed.
                            objIoXML.IdMaestra = idMaestraBefore;
                            objIoXML.IdComprobante = idComprobanteBefore;
                        }
                        finally
                        {
                            // When the file exists, imports and duplicates are deleted unless
                            // KeepFiles is set. Any other failure moves the file into the
                            // ERRORES_IMPORTAR subfolder of PathXMLs, named by its file-name UUID.
                            if (deleteFile)
                            {
                                // The folder is created on demand, the first time any existing
                                // file is handled.
                                var path = string.Format("{0}\\ERRORES_IMPORTAR\\", PathXMLs);

                                if (!Directory.Exists(path)) Directory.CreateDirectory(path);
                                var newFile = Path.Combine(path, string.Format("{0}.xml", UUIDFile));
                                // An older copy in the error folder is deleted first, because
                                // File.Move throws when the destination file already exists.
                                if (File.Exists(newFile)) File.Delete(newFile);

                                if (string.IsNullOrEmpty(Mssg) || Mssg == "El comprobante ya existe")
                                {
                                    // With KeepFiles set, an imported or duplicate file stays
                                    // where it is.
                                    if (!resguardar) if (File.Exists(fileName)) File.Delete(fileName);
                                }
                                else
                                {
                                    // Only failures other than duplicates are moved, so the error
                                    // folder holds files that need attention.
                                    if (File.Exists(fileName)) File.Move(fileName, newFile);
                                }

                                // Real errors get the error-folder path appended to the message.
                                // Duplicates are reported with the third argument set to true.
                                // Successes are not reported here; their status is set after the
                                // batch insert.
                                if (!string.IsNullOrEmpty(Mssg) && Mssg != "El comprobante ya existe") Mssg = string.Format("{0} [{1}]", Mssg, newFile);
                                if (!string.IsNullOrEmpty(Mssg)) SetResultToImported(UUIDActivo, Mssg, Mssg == "El comprobante ya existe");
                            }
                            else SetResultToImported(UUIDActivo, Mssg, false);

                            // Insertar Bitácora
                            DataRow dtrBitacora = objIoXML.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            // A log row is written for every file, whatever the outcome. It is
                            // added after the catch block has trimmed the books, so the rollback
                            // never removes it.
                            dtrBitacora["NUM_DOC"] = objIoXML.IdBitacora;
                            // On success the log points at the last master row. On failure, a
                            // duplicate's stored id is logged negated, so an existing id of 57
                            // becomes -57, and any other failure logs 0.
                            if (string.IsNullOrEmpty(Mssg)) dtrBitacora["IdgMaestraSAT"] = objIoXML.IdMaestra - 1; else dtrBitacora["IdgMaestraSAT"] = referenceState > 0 ? referenceState * -1 : 0;
                            dtrBitacora["CVE_BLOQ"] = objIoXML.Cve_Bitacora;
                            dtrBitacora["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            dtrBitacora["USUARIO"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
                            dtrBitacora["NUMDOCPADRE"] = 0;
                            dtrBitacora["BLQPADRE"] = 0;
                            dtrBitacora["CONT_ENC"] = 1;
                            dtrBitacora["FileNameSAT"] = string.Format("{0}.xml", UUIDFile);
                            // Import and event times are both stamped when the row is built, in
                            // the same text format as FHA_ALTA.
                            dtrBitacora["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            dtrBitacora["FullFileNameSAT"] = fileName;
                            if (gMaestraInfo != null)
                            {
                                // XMLSAT stays empty when the UUID is longer than 36 characters,
                                // the length of a standard UUID. A file with two or more payments
                                // ends with a suffix such as -1, so its XML text is not logged.
                                dtrBitacora["XMLSAT"] = string.IsNullOrEmpty(gMaestraInfo.XML) ? "" : (!string.IsNullOrEmpty(gMaestraInfo.uuid) && gMaestraInfo.uuid.Length > 36) ? "" : gMaestraInfo.XML;
                                // Without parsed info, or with an empty origin, the origin is
                                // logged as "Desconocido".
                                dtrBitacora["OrigenSAT"] = string.IsNullOrEmpty(gMaestraInfo.Origen) ? "Desconocido" : gMaestraInfo.Origen;
                            }
                            else
                            {
                                dtrBitacora["XMLSAT"] = "";
                                dtrBitacora["OrigenSAT"] = "Desconocido";
                            }
                            dtrBitacora["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            dtrBitacora["gUsuarioSAT"] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                            dtrBitacora["EventoSAT"] = "Importación";
                            // SolicitudIdSAT ties every log row to the request being processed.
                            dtrBitacora["SolicitudIdSAT"] = WSSolicitudInfo.Id;
                            dtrBitacora["MessageSAT"] = Mssg;

                            objIoXML.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(dtrBitacora);
                            // IdBitacora is not touched by the rollback, so log numbers stay
                            // consecutive within a batch across failed and imported files.
                            objIoXML.IdBitacora++;
                        }
                    }

                    // The books of a batch are written only when at least one file was imported;
                    // otherwise errorMssg stays empty.
                    MssgGeneral = "Guardando comprobantes en la base de datos...";
                    // Se insertan los datos en las tablas satélite
                    string errorMssg = importattionResultOk.Count > 0 ? objIoXML.InsertBooksSAT() : string.Empty;
                    // Se guarda la Bitácora
                    MssgGeneral = "Guardando bitácora...";
                    // Imported files get their final status only here: "OK" when the insert
                    // returned no error text, otherwise the insert error. When no file was
                    // imported, the else branch marks no file and logs with "OK".
                    if (importattionResultOk.Count > 0 && string.IsNullOrEmpty(errorMssg))
                    {
                        foreach (string uuid in importattionResultOk)
                            SetResultToImported(uuid, "OK", true);
                        // The log rows of the batch, successes and failures alike, are saved with
                        // the batch outcome text.
                        objIoXML.InsertBitacoraSAT("OK");
                    }
                    else
                    {
                        foreach (string uuid in importattionResultOk)
                            SetResultToImported(uuid, errorMssg, false);
                        // An empty error text is turned into "OK" for the log call, which covers
                        // batches where every file failed.
                        objIoXML.InsertBitacoraSAT(errorMssg == string.Empty ? "OK" : errorMssg);
                    }

                }

                // Catalog auto-import runs once after every batch is stored, including when the
                // folder held no XML files.
                MssgGeneral = "Alta automática de catálogos...";
                UtilImport.ImportData();
                // Reaching this point means every batch ran. Individual file failures show only
                // through SetResultToImported and the log rows.
                return string.Empty;
            }
            catch (Exception Ex)
            {
                // Only the message of the escaped exception is returned to the caller.
                return Ex.Message;
            }
        }
    }
}

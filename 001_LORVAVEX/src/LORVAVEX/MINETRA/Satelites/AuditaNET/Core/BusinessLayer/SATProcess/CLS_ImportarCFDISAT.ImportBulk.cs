/*
 * Imports the downloaded CFDI XML files of one session and one CFDI type into the SAT books,
 * working in batches. Setup loads empty table schemas, book ids and table names onto one
 * CLS_SATProcess_DAL object. A loop then fetches up to MaxFilesByBulk pending files, parses each
 * by version, fills the in-memory book tables through BuildDataSATBooks and the payroll copy, logs
 * every file, bulk inserts the batch and updates statuses. It stops when search and download are
 * finished and a fetch returns no rows, or when ContFilesProcessed reaches MaxFilesForProcess,
 * where it relaunches the import and leaves through the MssgProcessNew exception.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using static LORVAVEX.PROCNASA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    internal partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// CFDIType decides two things: Invoice reads files from the emitidas folder and any other
        /// value from the recibidas folder, and only Received runs the cancelled-receipts save
        /// after each batch. The method does not rethrow; every failure ends up as text in the
        /// ErrorMssg field, which the final block reports through UpdateImportSATProcess.
        /// </summary>
        private void ImportXMLSAT_Bulk(CLS_SATProcess.CFDIType CFDIType)
        {
            // Errors in a single file are caught inside the per-file loop, so this outer handler
            // sees only failures that stop the whole run. These include a missing process status
            // row, a failing file move in the per-file cleanup and the deliberate MssgProcessNew
            // exception used to hand over to a relaunched import.
            try
            {
                // The flag is true when the configured license serial contains a fixed marker
                // text. It gates three things that must stay in step: the AddendaNumOrdenSAT
                // schema, its book id, and the extraction and book entry for that addenda. If only
                // one of them were enabled, BooksList would hold a null table or a book without an
                // id.
                bool blnIsMisatix = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("PACC-AR00-0000-000");

                //construct new import object
                CLS_SATProcess_DAL SATImportObj = new CLS_SATProcess_DAL();
                // The same flag is handed to the DAL here and to the maestra BAL just below, so
                // that parsing and inserting agree on whether the addenda book exists.
                SATImportObj.IsMISATIX = blnIsMisatix;

                //Bitácora comprobante obj
                CLS_BitacoraInfo BitacoraInfo = new CLS_BitacoraInfo();

                //maestra por registro obj
                CLS_gMaestraInfo MaestraInfoSAT = new CLS_gMaestraInfo();
                // The BAL supplies the table schemas and the CFDI version check. gMaestraSAT_DAL
                // is only used after a batch of received CFDIs, for the cancelled-receipts save.
                CLS_gMaestraSAT_BAL MaestraInfoSAT_BAL = new CLS_gMaestraSAT_BAL();
                MaestraInfoSAT_BAL.SetIsMisatix(blnIsMisatix);
                CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();

                //compania obj
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                // The company data is read once and shared by every per-file CLS_IoXML_BAL and by
                // UtilImport, so a change to it during a run is not seen until the next run.
                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

                // Configuracion General
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                // The default groupings and the control list below are loaded once and attached to
                // each new CLS_IoXML_BAL as AgrupacionesList and CompanyList.
                List<CLS_AgrupacionesInfo> PredeterminadosSAT = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();

                List<CLS_CompConInfo> ControlOperCLSInfo = new CLS_ComConBAL().GetEntityObjects();

                // These three complement objects live outside the file loop and are handed to
                // BuildDataSATBooks for every file. Vales de despensa is replaced on each parsed
                // file. The addenda object is passed into GetAddendanumOrden and replaced only
                // when the license flag is set. The fuel statement object is replaced only while
                // the EstadoDeCuentaCombustible setting is on; otherwise each stays the empty
                // instance created here.
                CLS_AddendaNumOrden_Info objAddendaNumOrden = new CLS_AddendaNumOrden_Info();
                CLS_ValesDeDespensa_Info objValesDeDespensa = new CLS_ValesDeDespensa_Info();
                CLS_EstadoDeCuentaCombustibleInfo objEstadoDeCueCombustible = new CLS_EstadoDeCuentaCombustibleInfo();

                // When the configured folder is the default relative text, it is rooted at
                // ExecutionPath; any other value is used as given. The session id and a trailing
                // backslash are then appended. Example: a folder of "D:\XML" with SesionId 42
                // gives "D:\XML\42\", and the default gives ExecutionPath + "\Importacion
                // xml\FacturasEmitidas\42\".
                FacturasEmitidasDir = ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\" : ConfGeneralInfo.FolderFacturasEmitidas + "\\" + SesionId + "\\";
                // The received folder follows the same rule and also ends in a backslash. The file
                // path built for each UUID depends on that trailing separator.
                FacturasRecibidasDir = ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\" : ConfGeneralInfo.FolderFacturasRecibidas + "\\" + SesionId + "\\";
                RetencionesEmitidasDir = ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId + "\\" : ConfGeneralInfo.FolderRetencionesEmitidas + "\\" + SesionId + "";
                RetencionesRecibidasDir = ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas" ? ExecutionPath + "\\" + ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\" : ConfGeneralInfo.FolderRetencionesRecibidas + "\\" + SesionId + "\\";

                DirectoryInfo FacturasDir = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo FacturasRecibidasDirectoryInfo = new DirectoryInfo(FacturasRecibidasDir);
                // Only this directory is read. Invoice maps to the emitidas folder, and every
                // other CFDIType maps to the recibidas folder; the retenciones folders are
                // computed but not read in this method.
                DirectoryInfo CFDIDir = CFDIType == CLS_SATProcess.CFDIType.Invoice ? FacturasDir : FacturasRecibidasDirectoryInfo;

                // Each GetTableSchema call returns a DataTable shaped like one book. The second
                // argument selects the header table ("1") or the detail table ("2"), which is why
                // gComprobanteSATENC and ValesDeDespensaSAT are each requested twice. These tables
                // are created once and wrapped into BooksList again at the start of every batch.
                DataTable DTSATMaestra = MaestraInfoSAT_BAL.GetTableSchema("gMaestraSat", "1");
                DataTable DTSATHeader = MaestraInfoSAT_BAL.GetTableSchema("gComprobanteSATENC", "1");
                DataTable DTSATDetails = MaestraInfoSAT_BAL.GetTableSchema("gComprobanteSATENC", "2");
                DataTable DTSATTrasladosHeader = MaestraInfoSAT_BAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable DTSATRetencionesHeader = MaestraInfoSAT_BAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                DataTable DTSATPago = MaestraInfoSAT_BAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable DTSATPagoDoctoRel = MaestraInfoSAT_BAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable DTSATPagoImpuestos = MaestraInfoSAT_BAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable DTSATPagoTraslado = MaestraInfoSAT_BAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable DTSATPagoRetencion = MaestraInfoSAT_BAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable DTSATBitacoraHeader = MaestraInfoSAT_BAL.GetTableSchema("gBitacoraSAT", "1");
                DataTable DTgSATReciboNomina = MaestraInfoSAT_BAL.GetTableSchema("gRecibosSAT", "1");
                DataTable DTSATComercioExteriorHeader = MaestraInfoSAT_BAL.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable DTSATComercioExteriormercHeader = MaestraInfoSAT_BAL.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable DTSATMercanciaDescrip = MaestraInfoSAT_BAL.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable DTSATImptoProducto = MaestraInfoSAT_BAL.GetTableSchema("Aud_ImpuestoProducto", "1");
                // The addenda schema stays null without the license flag; BooksList adds it only
                // under the same flag, so the null is never wrapped.
                DataTable DTSATAddendaNumOrden = null;
                if (blnIsMisatix)
                {
                    DTSATAddendaNumOrden = MaestraInfoSAT_BAL.GetTableSchema("AddendaNumOrdenSAT", "1");
                }
                DataTable DTSATValesDeDespensaSAT = MaestraInfoSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "1");
                DataTable DTSATValesDeDespensaSATDET = MaestraInfoSAT_BAL.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable DTSATEstadoDeCuentaCombustible = MaestraInfoSAT_BAL.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                // Obteniendo lista de libros
                CLS_Book objBookBAL = new CLS_Book();
                // Each GetBook result is copied onto the DAL as an id (Cve_*) and a physical table
                // name before the object is replaced by the next lookup. The DAL needs these to
                // stamp CVE_BLOQ and to target the bulk insert.
                CLS_BookInfo objBook = new CLS_BookInfo();

                // Asinando ID de los libros a la clase de importación
                objBook = objBookBAL.GetBook("gMaestraSat");
                SATImportObj.Cve_Maestra = objBook.Id;
                SATImportObj.MaestraTableName = objBook.HeaderTableName;

                // This book is the only one of these lookups that supplies both a header and a
                // detail table name. The detail name is the target for the gComprobanteSATDET
                // rows.
                objBook = objBookBAL.GetBook("gComprobanteSATENC");
                SATImportObj.Cve_Comprobante = objBook.Id;
                SATImportObj.ComprobanteTableName = objBook.HeaderTableName;
                SATImportObj.ComprobanteDETTableName = objBook.DetailTableName;

                objBook = objBookBAL.GetBook("Aud_ImpuestosTraslados");
                SATImportObj.Cve_ImpuestoTras = objBook.Id;
                SATImportObj.ImpuestoTrasTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("Aud_ImpuestosRetenciones");
                SATImportObj.Cve_ImpuestoRet = objBook.Id;
                SATImportObj.ImpuestoRetTableName = objBook.HeaderTableName;


                objBook = objBookBAL.GetBook("ComplementosPagosPagoSAT");
                SATImportObj.Cve_Pago = objBook.Id;
                SATImportObj.PagoTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                SATImportObj.Cve_PagoDocto = objBook.Id;
                SATImportObj.PagoDoctoTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("ComplementosPagosImpuestosSAT");
                SATImportObj.Cve_PagoImpuesto = objBook.Id;
                SATImportObj.PagoImpuestoTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("ComplementosPagosTrasladoSAT");
                SATImportObj.Cve_PagoTras = objBook.Id;
                SATImportObj.PagoTrasTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("ComplementosPagosRetencionSAT");
                SATImportObj.Cve_PagoRet = objBook.Id;
                SATImportObj.PagoRetTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("gRecibosSAT");
                SATImportObj.Cve_Recibo = objBook.Id;
                SATImportObj.ReciboTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("gBitacoraSAT");
                SATImportObj.Cve_Bitacora = objBook.Id;
                SATImportObj.BitacoraTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("ComercioExteriorSAT");
                SATImportObj.Cve_ComercioExteriorSAT = objBook.Id;
                SATImportObj.ComercioExteriorSATTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("ComercioExteriorMercanciaSAT");
                SATImportObj.Cve_ComercioExteriorMercanciaSAT = objBook.Id;
                SATImportObj.ComercioExteriorMercanciaSATTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("MercanciaDescripcionEspecificaSAT");
                SATImportObj.Cve_MercanciaDescripcionEspecificaSAT = objBook.Id;
                SATImportObj.MercanciaDescripcionEspecificaSATTableName = objBook.HeaderTableName;

                objBook = objBookBAL.GetBook("Aud_ImpuestoProducto");
                SATImportObj.Cve_ImpuestoProducto = objBook.Id;
                SATImportObj.ImpuestoProductoTableName = objBook.HeaderTableName;

                if (blnIsMisatix)
                {
                    objBook = objBookBAL.GetBook("AddendaNumOrdenSAT");
                    SATImportObj.Cve_numOrden = objBook.Id;
                    SATImportObj.numOrdenTableName = objBook.HeaderTableName;
                }

                objBook = objBookBAL.GetBook("ValesDeDespensaSAT");
                SATImportObj.Cve_ValesDeDespensa = objBook.Id;
                SATImportObj.ValesDeDespensaTableName = objBook.HeaderTableName;

                // The vales detail keeps the id of the ValesDeDespensaSAT book fetched just above
                // and takes that book's DetailTableName, so header and detail share one book id.
                SATImportObj.Cve_ValesDeDespensaDET = objBook.Id;
                SATImportObj.ValesDeDespensaTableNameDET = objBook.DetailTableName;

                objBook = objBookBAL.GetBook("EstadoDeCuentaCombustibleSAT");
                SATImportObj.Cve_EstadoDeCuentaCombustible = objBook.Id;
                SATImportObj.EstadoDeCuentaCombustibleTableName = objBook.HeaderTableName;

                // Al cargar los libros obtengo la configuración serializada
                DataTable DTProcess = CargarStatusProcesos();

                // Rows[0] needs at least one status row. If the table is empty, the
                // IndexOutOfRangeException reaches the outer catch and the whole import ends with
                // that message.
                DataRow drProcessRow = DTProcess.Rows[0];
                // These flags are fields. TerminoDescargas and TerminoBusqueda drive the main loop
                // condition and are read again after every batch, while the Import* values are
                // read only here for the whole run.
                AutoImmportClient = Convert.ToBoolean(drProcessRow["ImportClients"]);
                AutoImmportSupplier = Convert.ToBoolean(drProcessRow["ImportSuppliers"]);
                AutoImmportTrabajador = Convert.ToBoolean(drProcessRow["ImportEmployes"]);
                AutoImmportProduct = Convert.ToBoolean(drProcessRow["ImportProducts"]);
                AutoImportSupplierProduct = Convert.ToBoolean(drProcessRow["ImportSuplierProduct"]);
                AutoImportTrabajadorProduct = Convert.ToBoolean(drProcessRow["ImportEmployesProduct"]);
                TerminoDescargas = Convert.ToBoolean(drProcessRow["DownloadFinished"]);
                TerminoBusqueda = Convert.ToBoolean(drProcessRow["SearchFinished"]);
                // KeepFiles is read once. It decides whether XML files that were imported, or
                // found to be duplicates, are deleted from the session folder after processing.
                bool KeepFiles = Convert.ToBoolean(drProcessRow["KeepFiles"]);

                // UtilImport gathers master data (clients, products, suppliers, employees and
                // their concepts) through ReadXML for each file, then ImportData applies it once
                // per batch. It is built from the same status row as the flags above, so both
                // copies agree for the whole run.
                UtilImport = new CLS_UtilImport()
                {
                    CallBack = new CLS_BackgroundCallBack(),
                    CompanyInfo = CompaniaInfo,
                    ImportClient = Convert.ToBoolean(drProcessRow["ImportClients"]),
                    ImportProduct = Convert.ToBoolean(drProcessRow["ImportProducts"]),
                    ImportSupplier = Convert.ToBoolean(drProcessRow["ImportSuppliers"]),
                    ImportSupplierProduct = Convert.ToBoolean(drProcessRow["ImportSuplierProduct"]),
                    ImportEmployee = Convert.ToBoolean(drProcessRow["ImportEmployes"]),
                    ImportEmployeeConcept = Convert.ToBoolean(drProcessRow["ImportEmployesProduct"])
                };

                // Obteniendo books adicionales
                InicializarBooksAdicionales(MaestraInfoSAT_BAL);

                // These lists are created again at the top of every batch. The instances made here
                // only give them a value before the loop starts.
                List<string> UUIDList = new List<string>();
                List<string> UUIDError = new List<string>();
                List<string[]> uuidsCancelados = new List<string[]>();

                // Starting at 1 makes the loop body run at least once, even when search and
                // download are already marked finished.
                int IndicadorTerminado = 1;

                // The loop continues while search or download is still running, or while the last
                // fetch returned rows. Example: both finished and the fetch returned 5 rows, so
                // one more pass checks for more; both finished and 0 rows, so it exits; download
                // still running and 0 rows, so it sleeps 10 seconds and polls again.
                while (!(TerminoBusqueda && TerminoDescargas) || IndicadorTerminado > 0)
                {
                    // Cargar Tablas para la importación masiva de CFDI SAT
                    SATImportObj.BooksList = new System.Collections.Generic.List<CLS_SATProcess_DAL.SATBooks>();
                    // BooksList is rebuilt for every batch from the same schema tables. The names
                    // given here are the keys used later by BooksList.Find ("gMaestraSat",
                    // "gComprobanteSATENC", "gComprobanteSATDET", "gBitacoraSAT"). Some keys
                    // differ from the GetBook names, such as "ComplementosPagosPago" against
                    // "ComplementosPagosPagoSAT", so lookups must use these exact spellings.
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATMaestra, "gMaestraSat"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATHeader, "gComprobanteSATENC"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATDetails, "gComprobanteSATDET"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATTrasladosHeader, "Aud_ImpuestosTraslados"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATRetencionesHeader, "Aud_ImpuestosRetenciones"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATPago, "ComplementosPagosPago"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATPagoDoctoRel, "ComplementosPagosDoctoRelacionado"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATPagoImpuestos, "ComplementosPagosImpuestos"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATPagoTraslado, "ComplementosPagosTraslado"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATPagoRetencion, "ComplementosPagosRetencion"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTgSATReciboNomina, "gRecibosSAT"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATBitacoraHeader, "gBitacoraSAT"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATComercioExteriorHeader, "ComercioExteriorSAT"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATComercioExteriormercHeader, "ComercioExteriorMercanciaSAT"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATMercanciaDescrip, "MercanciaDescripcionEspecificaSAT"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATImptoProducto, "Aud_ImpuestoProducto"));
                    if (blnIsMisatix)
                    {
                        // Only under the license flag, matching the schema and the book id loaded
                        // earlier.
                        SATImportObj.BooksList.Add(AddDTToProcess(DTSATAddendaNumOrden, "AddendaNumOrdenSAT"));
                    }
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATValesDeDespensaSAT, "ValesDeDespensaSAT"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATValesDeDespensaSATDET, "ValesDeDespensaSATDET"));
                    SATImportObj.BooksList.Add(AddDTToProcess(DTSATEstadoDeCuentaCombustible, "EstadoDeCuentaCombustibleSAT"));

                    // Every Id* counter restarts at 0 for each batch. They are the NUM_DOC values
                    // written into the batch tables, and the payroll and bitácora code addresses
                    // rows as Rows[IdMaestra - 1] and Rows[IdComprobante - 1]. That only works
                    // while each counter equals the number of rows already in its book table.
                    SATImportObj.IdMaestra = 0;
                    SATImportObj.IdComprobante = 0;
                    SATImportObj.IdImpuestoTras = 0;
                    SATImportObj.IdImpuestoRet = 0;
                    SATImportObj.IdPago = 0;
                    SATImportObj.IdPagoDocto = 0;
                    SATImportObj.IdPagoImpuesto = 0;
                    SATImportObj.IdPagoRet = 0;
                    SATImportObj.IdPagoTras = 0;
                    SATImportObj.IdRecibo = 0;
                    SATImportObj.IdBitacora = 0;
                    SATImportObj.IdComercioExteriorSAT = 0;
                    SATImportObj.IdComercioExteriorMercanciaSAT = 0;
                    SATImportObj.IdMercanciaDescripcionEspecificaSAT = 0;
                    SATImportObj.IdImpuestoProducto = 0;
                    SATImportObj.IdnumOrden = 0;
                    SATImportObj.IdValesDeDespensa = 0;
                    SATImportObj.IdValesDeDespensaDET = 0;
                    SATImportObj.IdEstadoDeCuentaCombustible = 0;

                    // A fresh UUID list for each batch. The insert and the status update after the
                    // batch cover only this batch's successful files.
                    UUIDList = new List<string>();
                    UUIDError = new List<string>();
                    uuidsCancelados = new List<string[]>();
                    List<string> FilesPath = new List<string>();

                    // DataTable con los archivos a descargar en lote
                    DataTable FilesList = SATImportObj.GetDownloadedCFDIs(SesionId, (int)CFDIType, MaxFilesByBulk);
                    // A null result counts as zero rows. That lets the loop end once search and
                    // download are done, and it triggers the 10-second wait while they are not.
                    if (FilesList != null)
                        IndicadorTerminado = FilesList.Rows.Count;
                    else
                        IndicadorTerminado = 0;

                    if (FilesList != null && FilesList.Rows.Count > 0)
                    {

                        foreach (DataRow FilesRow in FilesList.Rows)
                        {
                            // Builds the expected file path from the directory and the UUID.
                            // Example: a FullName of "C:\App\Importacion
                            // xml\FacturasRecibidas\42\" and UUID "ABC" give "C:\App\Importacion
                            // xml\FacturasRecibidas\42\ABC.xml".
                            FilesPath.Add(string.Format("{0}{1}.xml", CFDIDir.FullName, FilesRow["UUID"].ToString()));
                            // Cancelled rows are kept as {UUID, cancellation date}; a DBNull date
                            // becomes "". After the batch, they feed UpdatagMaestraCancelado
                            // whether or not the file imports.
                            if (Convert.ToBoolean(FilesRow["Cancelled"]))
                                uuidsCancelados.Add(new string[] { FilesRow["UUID"].ToString(), FilesRow["DateCancellation"] == DBNull.Value ? "" : FilesRow["DateCancellation"].ToString() });
                        }
                    }

                    // Obtengo nuevamente la configuración general para verificar si quieren o no guardar los temporales de la importación
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    // Each file is handled inside its own try/catch/finally. A parse or build
                    // failure marks only that file, and every file, including failed ones, gets a
                    // bitácora row.
                    foreach (string NombreArchivo in FilesPath)
                    {
                        // The counter is incremented before any check, so missing, duplicate and
                        // invalid files all count toward MaxFilesForProcess. It is not reset per
                        // batch here.
                        ContFilesProcessed++;
                        // An empty MessageError means success; the finally block branches on this
                        // value and on the duplicate text.
                        string MessageError = string.Empty;
                        // Becomes false only when the file is absent from disk. The finally block
                        // then skips every file operation and reports the error directly.
                        bool FileExists = true;

                        try
                        {
                            // Takes the text between the last backslash and the last dot as the
                            // UUID. Example: "C:\x\42\ABC-1.xml" gives "ABC-1". It is set before
                            // any check, so even a missing file is logged and reported under its
                            // UUID; once parsing succeeds it is replaced by the UUID inside the
                            // XML.
                            UUIDActivo = NombreArchivo.Substring(NombreArchivo.LastIndexOf(@"\") + 1, (NombreArchivo.LastIndexOf(".") - NombreArchivo.LastIndexOf(@"\") - 1));

                            if (!File.Exists(NombreArchivo))
                            {
                                FileExists = false;
                                // This message reaches MessageError through the catch below, and
                                // with FileExists false the status is set to failed without
                                // touching the folders.
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            // A UUID already in the maestra book is rejected with this exact text.
                            // The finally block compares against it: the file is deleted like a
                            // success (unless KeepFiles) and the status update receives true.
                            if (SATImportObj.ExistgMaestra(UUIDActivo))
                                throw new Exception("El comprobante ya existe");

                            // A new CLS_IoXML_BAL is made for each file. The tax, payment and
                            // foreign-trade lists read from it below come from this file's
                            // instance.
                            BitacoraInfo = new CLS_BitacoraInfo();
                            CLS_IoXML_BAL IOBAL = new CLS_IoXML_BAL()
                            {
                                FacturakInfo = CompaniaInfo,
                                GralConfig = ConfGeneralInfo,
                                AgrupacionesList = PredeterminadosSAT,
                                CompanyList = ControlOperCLSInfo
                            };

                            // Both models are created, but only the one matching Version is
                            // loaded. The payroll section checks Version again to decide which one
                            // to use.
                            cfdv3_3.Comprobante comprobante1 = new cfdv3_3.Comprobante();
                            cfdv3_2.Comprobante comprobante2 = new cfdv3_2.Comprobante();

                            // When IsValid returns false, the else branch throws "El archivo XML
                            // no es válido" and nothing for this file is added to the books.
                            if (IOBAL.IsValid(NombreArchivo))
                            {
                                // MaestraInfoSAT is replaced for each valid file and starts with
                                // the raw XML text, which the later steps, the payment split and
                                // the bitácora row all read.
                                MaestraInfoSAT = new CLS_gMaestraInfo();
                                MaestraInfoSAT.XML = IOBAL.ReadTextFile(NombreArchivo, null);
                                // Creates the base comprobante object that the version-specific
                                // conversion below completes.
                                CLS_gComprobanteInfo gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(null, MaestraInfoSAT, 0);

                                // Only the exact text "3.3" takes the 3.3 path. Any other version
                                // string, including an unexpected one, is parsed with the 3.2
                                // model.
                                string Version = MaestraInfoSAT_BAL.GetVersionComprobante(MaestraInfoSAT.XML);

                                if (Version == "3.3")
                                {
                                    // For 3.3 the steps run in this order: the typed model is
                                    // loaded, GetXMLInfo3_3 fills the maestra info, SetImpuestoISH
                                    // changes it by reference, local retentions and transfers are
                                    // set on the BAL, and CreategComprobanteObject3_3 builds the
                                    // comprobante from the model and the path.
                                    comprobante1 = cfdv3_3.Comprobante.LoadFromFile(NombreArchivo);
                                    /*--=--Carga de manera separada----y-------------- llenado de objetos XMLInfo y gComprobanteInfo*/
                                    MaestraInfoSAT = IOBAL.GetXMLInfo3_3(MaestraInfoSAT, comprobante1, BitacoraInfo);
                                    //INICIO ISH

                                    /*--=--Manejo del Impuesto FISH Federal de Secretaria de Hacienda */
                                    IOBAL.SetImpuestoISH(ref MaestraInfoSAT, comprobante1);

                                    //INICIO SET RETENCIONES LOCALES v3.3

                                    IOBAL.SetRetencionesLocales33(comprobante1);

                                    IOBAL.SetTrasladosLocales33(comprobante1);

                                    //INICIO CONVERSION
                                    gComprobanteInfo = IOBAL.CreategComprobanteObject3_3(gComprobanteInfo, comprobante1,
                                        NombreArchivo);
                                    //FIN CONVERSION

                                    UUIDActivo = MaestraInfoSAT.uuid;

                                    // The previous addenda object is passed in and replaced by the
                                    // result, so without the license flag it stays the empty
                                    // instance from setup.
                                    if (blnIsMisatix)
                                    {
                                        objAddendaNumOrden = GetAddendanumOrden(MaestraInfoSAT, objAddendaNumOrden);
                                    }

                                    objValesDeDespensa = GetComplementoValesDeDespensa(MaestraInfoSAT);

                                    // Checked on the configuration reloaded for this batch. When
                                    // the extraction returns null, the DAL's
                                    // IsNullEstadoDeCuentaCombustible flag is set to true and the
                                    // null object is passed on to BuildDataSATBooks.
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        objEstadoDeCueCombustible = GetEstadoDeCuentaCombustible(MaestraInfoSAT);
                                        if (objEstadoDeCueCombustible == null)
                                        {
                                            SATImportObj.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }  
                                }
                                else
                                {
                                    // The 3.2 path mirrors the 3.3 one. It calls
                                    // SetTrasladosLocales32 but no local-retentions step, and
                                    // converts through the static CreategComprobanteObject
                                    // overload.
                                    comprobante2 = cfdv3_2.Comprobante.LoadFromFile(NombreArchivo);
                                    /*--=--Carga de manera separada----y-xxxxxxxxxx-------- llenado de objetos XMLInfo y gComprobanteInfo*/

                                    MaestraInfoSAT = IOBAL.GetXMLInfo(MaestraInfoSAT, comprobante2, BitacoraInfo);
                                    /*--=--Manejo del Impuesto FISH Federal de Secretaria de Hacienda */
                                    IOBAL.SetImpuestoISH(ref MaestraInfoSAT, comprobante2);
                                    IOBAL.SetTrasladosLocales32(comprobante2);
                                    gComprobanteInfo = CLS_IoXMLBAL.CreategComprobanteObject(gComprobanteInfo, comprobante2,
                                        NombreArchivo);

                                    UUIDActivo = MaestraInfoSAT.uuid;

                                    if (blnIsMisatix)
                                    {
                                        objAddendaNumOrden = GetAddendanumOrden(MaestraInfoSAT, objAddendaNumOrden);
                                    }

                                    objValesDeDespensa = GetComplementoValesDeDespensa(MaestraInfoSAT);

                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        objEstadoDeCueCombustible = GetEstadoDeCuentaCombustible(MaestraInfoSAT);
                                        if (objEstadoDeCueCombustible == null)
                                        {
                                            SATImportObj.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }                                  
                                }

                                // These lists are taken from this file's BAL after parsing and go
                                // unchanged to BuildDataSATBooks; only the payment list is split.
                                List<CLS_ImpuestosTrasladosInfo> ImpuestosTrasladados = IOBAL.GetImpuestosTrasladados();
                                List<CLS_ImpuestosRetencionesInfo> ImpuestosRetenidos = IOBAL.GetImpuestosRetenidos();
                                List<CLS_PagoSATInfo> arrComplementosPagos = IOBAL.GetPagos();
                                List<CLS_ComercioExteriorSATInfo> arrComercioExterior = IOBAL.GetComercioExteriorList();

                                // Without a payment complement, the CFDI is written once. A
                                // non-empty return from BuildDataSATBooks is an error text and is
                                // rethrown, so the file is caught as failed.
                                if (arrComplementosPagos.Count == 0)
                                {
                                    string r2 = SATImportObj.BuildDataSATBooks(MaestraInfoSAT, gComprobanteInfo, ImpuestosTrasladados, ImpuestosRetenidos, arrComplementosPagos, arrComercioExterior, objAddendaNumOrden, objValesDeDespensa, objEstadoDeCueCombustible);
                                    if (!string.IsNullOrEmpty(r2))
                                        throw new Exception(r2);
                                }
                                else
                                {
                                    // Keeps the original UUID and XML, because every pass after
                                    // the first changes them on the shared objects.
                                    string uuidHeader = MaestraInfoSAT.uuid;
                                    string xmlHeader = MaestraInfoSAT.XML;
                                    // Each payment becomes its own maestra/comprobante record.
                                    // Only the first keeps the real UUID and the XML; the rest get
                                    // a null XML and the suffix "-i". Example: UUID "U" with 3
                                    // payments gives records "U", "U-1" and "U-2".
                                    for (Int32 i = 0; i < arrComplementosPagos.Count; i++)
                                    {
                                        /*
                                         * Si es mayor a uno siginifca que se construye el complemento de pagos lo repite de acuerdo al nuemro de pagos.
                                         */
                                        List<CLS_PagoSATInfo> idt = new List<CLS_PagoSATInfo>();
                                        idt.Add(arrComplementosPagos[i]);
                                        if (i > 0)
                                        {
                                            MaestraInfoSAT.XML = null;
                                            MaestraInfoSAT.uuid = string.Format("{0}-{1}", uuidHeader, i.ToString());
                                            gComprobanteInfo.UUID = string.Format("{0}-{1}", uuidHeader, i.ToString());
                                        }

                                        string r2 = SATImportObj.BuildDataSATBooks(MaestraInfoSAT, gComprobanteInfo, ImpuestosTrasladados, ImpuestosRetenidos, idt, arrComercioExterior, objAddendaNumOrden, objValesDeDespensa, objEstadoDeCueCombustible);
                                        if (!string.IsNullOrEmpty(r2))
                                            throw new Exception(r2);
                                    }
                                    // With two or more payments the XML was nulled on the later
                                    // passes. It is restored here so the master-data import and
                                    // the bitácora row still get the document. MaestraInfoSAT.uuid
                                    // keeps the last suffix.
                                    if (string.IsNullOrEmpty(MaestraInfoSAT.XML))
                                    {
                                        MaestraInfoSAT.XML = xmlHeader;
                                    }
                                }

                                #region  Validar si es un recibo de nómina y copiar los datos al libro GeneralajaSAT 

                                // The payroll copy runs only when the Origen set during parsing is
                                // exactly this text. It adds gRecibosSAT rows and adjusts the
                                // maestra and comprobante rows that were just built.
                                if (MaestraInfoSAT.Origen == "Recibos de Nómina")
                                {
                                    CLS_ReciboSAT_BAL gSATReciboNominaBAL = new CLS_ReciboSAT_BAL();

                                    // The payroll BAL methods take a 3.2 model, so a 3.3 document
                                    // is copied field by field into one. A 3.2 document is used as
                                    // loaded.
                                    Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante cfdi = new Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();

                                    if (Version == "3.3")
                                    {
                                        cfdi.Complemento = new ComprobanteComplemento();
                                        cfdi.Complemento.Any = comprobante1.Complemento.Any;

                                        cfdi.Emisor = new ComprobanteEmisor();
                                        cfdi.Emisor.rfc = comprobante1.Emisor.Rfc;
                                        cfdi.Emisor.nombre = comprobante1.Emisor.Nombre;

                                        cfdi.Receptor = new ComprobanteReceptor();
                                        cfdi.Receptor.rfc = comprobante1.Receptor.Rfc;
                                        cfdi.Receptor.nombre = comprobante1.Receptor.Nombre;
                                        // The receiver address is filled with empty strings
                                        // instead of being left null. The 3.3 receiver supplies no
                                        // address fields in this mapping.
                                        cfdi.Receptor.Domicilio = new t_Ubicacion();
                                        cfdi.Receptor.Domicilio.calle = "";
                                        cfdi.Receptor.Domicilio.noExterior = "";
                                        cfdi.Receptor.Domicilio.noInterior = "";
                                        cfdi.Receptor.Domicilio.referencia = "";
                                        cfdi.Receptor.Domicilio.colonia = "";
                                        cfdi.Receptor.Domicilio.localidad = "";
                                        cfdi.Receptor.Domicilio.municipio = "";
                                        cfdi.Receptor.Domicilio.estado = "";
                                        cfdi.Receptor.Domicilio.pais = "";
                                        cfdi.Receptor.Domicilio.codigoPostal = "";
                                        

                                        cfdi.serie = comprobante1.Serie;
                                        cfdi.folio = comprobante1.Folio;
                                        cfdi.Moneda = comprobante1.Moneda;
                                        cfdi.TipoCambio = comprobante1.TipoCambio.ToString();
                                        cfdi.metodoDePago = comprobante1.MetodoPago;
                                        cfdi.condicionesDePago = comprobante1.CondicionesDePago;
                                        cfdi.formaDePago = comprobante1.FormaPago;

                                        cfdi.subTotal = comprobante1.SubTotal;
                                        cfdi.total = comprobante1.Total;

                                        cfdi.Conceptos = new List<ComprobanteConcepto>();
                                        // Concepts are mapped one to one, with ClaveUnidad going
                                        // into unidad. The first concept's description later
                                        // becomes TipoNominaSAT, so a payroll CFDI needs at least
                                        // one concept; otherwise the index throws and the file is
                                        // caught as failed.
                                        foreach (cfdv3_3.ComprobanteConcepto concepto33 in comprobante1.Conceptos)
                                        {
                                            ComprobanteConcepto concepto = new ComprobanteConcepto();
                                            concepto.cantidad = concepto33.Cantidad;
                                            concepto.descripcion = concepto33.Descripcion;
                                            concepto.importe = concepto33.Importe;
                                            concepto.noIdentificacion = concepto33.NoIdentificacion;
                                            concepto.unidad = concepto33.ClaveUnidad;
                                            concepto.valorUnitario = concepto33.ValorUnitario;
                                            cfdi.Conceptos.Add(concepto);
                                        }


                                        cfdi.Conceptos[0].descripcion = comprobante1.Conceptos[0].Descripcion;

                                    }
                                    else
                                    {
                                        cfdi = comprobante2;
                                    }

                                    List<CLS_BookDataset> lstBookDataset = new List<CLS_BookDataset>();

                                    String NominaVersion = "";

                                    // The file is read a second time as a DataSet. Tables are
                                    // inferred from element names, so a "Nomina" table exists only
                                    // when the document has that node. Without it, or without a
                                    // Version column, the list stays empty and no receipt rows are
                                    // added.
                                    DataSet ds = new DataSet();
                                    ds.ReadXml(NombreArchivo);
                                    if (ds != null && ds.Tables.Contains("Nomina") && ds.Tables["Nomina"].Rows.Count > 0)
                                    {
                                        if (ds.Tables["Nomina"].Columns.Contains("Version"))
                                        {
                                            // Version "1.2" uses the 1.2 reader; every other value
                                            // found in that column falls back to the 1.1 reader.
                                            if (ds.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                            {
                                                NominaVersion = "1.2";
                                                lstBookDataset = gSATReciboNominaBAL.GetNomina12BookDataSet_List(NombreArchivo, cfdi, MaestraInfoSAT.uuid);
                                            }
                                            else
                                            {
                                                NominaVersion = "1.1";
                                                lstBookDataset = gSATReciboNominaBAL.GetNominaBookDataSet_List(NombreArchivo, cfdi, MaestraInfoSAT.uuid);
                                            }
                                        }
                                    }


                                    // Each dataset in the list is one set of payroll header rows.
                                    // The counter tells the first one, which reuses the maestra
                                    // and comprobante rows already built, from later ones, which
                                    // each get cloned rows.
                                    if (lstBookDataset.Count > 0)
                                    {
                                        Int32 ContadorRecibosMultiplesComplemento = 0;
                                        foreach (CLS_BookDataset InfoDataSet in lstBookDataset)
                                        {
                                            // The key, date, periodicity and totals come from the
                                            // first header row only, and are applied to the
                                            // maestra and comprobante rows after the per-line
                                            // loop.
                                            String ClaveNominaSAT = InfoDataSet.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value ? InfoDataSet.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                            if (ContadorRecibosMultiplesComplemento > 0)
                                            {
                                                // For later datasets, the hyphen-free UUID inside
                                                // the key gets the counter appended. Example: UUID
                                                // "AB-CD" with counter 1 turns "ABCD" into "ABCD1".
                                                ClaveNominaSAT = ClaveNominaSAT.Replace(MaestraInfoSAT.uuid.Replace("-", ""), string.Format("{0}{1}", MaestraInfoSAT.uuid.Replace("-", ""), ContadorRecibosMultiplesComplemento.ToString()));
                                            }
                                            String FechaPagoSAT = InfoDataSet.HeaderTable.Rows[0]["FechaPagoSAT"] != DBNull.Value ? Convert.ToDateTime(InfoDataSet.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : string.Empty;
                                            String PeriodicidadPagoSAT = InfoDataSet.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value ? InfoDataSet.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                            // A DBNull total or subtotal counts as 0, and the
                                            // discount is the difference. Example: SubtotalSAT
                                            // 1000 and TotalSAT 850 give DescuentoSAT 150.
                                            Double TotalSAT = InfoDataSet.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value ? Convert.ToDouble(InfoDataSet.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0;
                                            Double SubtotalSAT = InfoDataSet.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value ? Convert.ToDouble(InfoDataSet.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0;
                                            Double DescuentoSAT = SubtotalSAT - TotalSAT;
                                            // One gRecibosSAT row per header line. NUM_DOC comes
                                            // from IdRecibo, which is incremented after each row
                                            // is added.
                                            foreach (DataRow Linea in InfoDataSet.HeaderTable.Rows)
                                            {
                                                DataRow drowReciboRow = DTgSATReciboNomina.NewRow();
                                                #region Llenado de datos originales

                                                drowReciboRow["NUM_DOC"] = SATImportObj.IdRecibo;
                                                drowReciboRow["CVE_BLOQ"] = SATImportObj.Cve_Recibo;
                                                drowReciboRow["ComprobanteBookIdSAT"] = SATImportObj.Cve_Comprobante;
                                                drowReciboRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                drowReciboRow["USUARIO"] = gUsuario.Iniciales;
                                                drowReciboRow["NUMDOCPADRE"] = 0;
                                                drowReciboRow["BLQPADRE"] = 0;
                                                drowReciboRow["CONT_ENC"] = 1;
                                                drowReciboRow["ClaveNominaSAT"] = ClaveNominaSAT;
                                                // Links the receipt to its comprobante row. The code
                                                // treats IdComprobante - 1 as the row just built.
                                                // For later datasets this runs before the clone, so
                                                // IdComprobante is the index the clone will take.
                                                // Example: IdComprobante 5 after the build gives 4
                                                // for the first dataset; the second dataset gets 5,
                                                // then row 5 is added and the counter becomes 6.
                                                drowReciboRow["ComprobanteIdSAT"] = SATImportObj.IdComprobante - (ContadorRecibosMultiplesComplemento > 0 ? 0 : 1);
                                                // Optional payroll fields are copied only when the
                                                // source table has the column; otherwise they are
                                                // stored as DBNull. This lets the 1.1 and 1.2
                                                // readers return different column sets.
                                                drowReciboRow["TipoNominaSAT"] = Linea.Table.Columns.Contains("TipoNominaSAT") ? Linea["TipoNominaSAT"] : System.DBNull.Value;
                                                drowReciboRow["EmisorCurpSAT"] = Linea.Table.Columns.Contains("EmisorCurpSAT") ? Linea["EmisorCurpSAT"] : System.DBNull.Value;
                                                drowReciboRow["SindicalizadoSAT"] = Linea.Table.Columns.Contains("SindicalizadoSAT") ? Linea["SindicalizadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["ClaveEntFedSAT"] = Linea.Table.Columns.Contains("ClaveEntFedSAT") ? Linea["ClaveEntFedSAT"] : System.DBNull.Value;
                                                drowReciboRow["SubRFCLaboraSAT"] = Linea.Table.Columns.Contains("SubRFCLaboraSAT") ? Linea["SubRFCLaboraSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipoOtroPagoSAT"] = Linea.Table.Columns.Contains("TipoOtroPagoSAT") ? Linea["TipoOtroPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["OtroPagoClaveSAT"] = Linea.Table.Columns.Contains("OtroPagoClaveSAT") ? Linea["OtroPagoClaveSAT"] : System.DBNull.Value;
                                                drowReciboRow["VersionSAT"] = Linea.Table.Columns.Contains("VersionSAT") ? Linea["VersionSAT"] : System.DBNull.Value;
                                                drowReciboRow["Series_FoliosSAT"] = Linea.Table.Columns.Contains("Series_FoliosSAT") ? Linea["Series_FoliosSAT"] : System.DBNull.Value;
                                                drowReciboRow["ConceptoPagoSAT"] = Linea.Table.Columns.Contains("ConceptoPagoSAT") ? Linea["ConceptoPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["FormaPagoSAT"] = Linea.Table.Columns.Contains("FormaPagoSAT") ? Linea["FormaPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["CondicionesDePagoSAT"] = Linea.Table.Columns.Contains("CondicionesDePagoSAT") ? Linea["CondicionesDePagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["MetodoPagoSAT"] = Linea.Table.Columns.Contains("MetodoPagoSAT") ? Linea["MetodoPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["ErrorMessageSAT"] = Linea.Table.Columns.Contains("ErrorMessageSAT") ? Linea["ErrorMessageSAT"] : System.DBNull.Value;
                                                drowReciboRow["NoInteriorSAT"] = Linea.Table.Columns.Contains("NoInteriorSAT") ? Linea["NoInteriorSAT"] : System.DBNull.Value;
                                                drowReciboRow["IdOperationSAT"] = Linea.Table.Columns.Contains("IdOperationSAT") ? Linea["IdOperationSAT"] : System.DBNull.Value;
                                                drowReciboRow["FolioSAT"] = Linea.Table.Columns.Contains("FolioSAT") ? Linea["FolioSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipoRegimenSAT"] = Linea.Table.Columns.Contains("TipoRegimenSAT") ? Linea["TipoRegimenSAT"] : System.DBNull.Value;

                                                drowReciboRow["TipoPercepcion_DeduccionSAT"] = Linea.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? Linea["TipoPercepcion_DeduccionSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipoMovimientoSAT"] = Linea.Table.Columns.Contains("TipoMovimientoSAT") ? Linea["TipoMovimientoSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipoJornadaSAT"] = Linea.Table.Columns.Contains("TipoJornadaSAT") ? Linea["TipoJornadaSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipoHorasExtraSAT"] = Linea.Table.Columns.Contains("TipoHorasExtraSAT") ? Linea["TipoHorasExtraSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipoContratoSAT"] = Linea.Table.Columns.Contains("TipoContratoSAT") ? Linea["TipoContratoSAT"] : System.DBNull.Value;
                                                drowReciboRow["SucursalSAT"] = Linea.Table.Columns.Contains("SucursalSAT") ? Linea["SucursalSAT"] : System.DBNull.Value;
                                                drowReciboRow["SerieSAT"] = Linea.Table.Columns.Contains("SerieSAT") ? Linea["SerieSAT"] : System.DBNull.Value;
                                                drowReciboRow["RiesgoPuestoSAT"] = Linea.Table.Columns.Contains("RiesgoPuestoSAT") ? Linea["RiesgoPuestoSAT"] : System.DBNull.Value;
                                                drowReciboRow["RFCSAT"] = Linea.Table.Columns.Contains("RFCSAT") ? Linea["RFCSAT"] : System.DBNull.Value;
                                                drowReciboRow["RegistroPatronalSAT"] = Linea.Table.Columns.Contains("RegistroPatronalSAT") ? Linea["RegistroPatronalSAT"] : System.DBNull.Value;
                                                drowReciboRow["RfcPatronOrigenSAT"] = Linea.Table.Columns.Contains("RfcPatronOrigenSAT") ? Linea["RfcPatronOrigenSAT"] : System.DBNull.Value;
                                                drowReciboRow["ReferenciaSAT"] = Linea.Table.Columns.Contains("ReferenciaSAT") ? Linea["ReferenciaSAT"] : System.DBNull.Value;
                                                drowReciboRow["RazonSocialSAT"] = Linea.Table.Columns.Contains("RazonSocialSAT") ? Linea["RazonSocialSAT"] : System.DBNull.Value;
                                                drowReciboRow["PuestoSAT"] = Linea.Table.Columns.Contains("PuestoSAT") ? Linea["PuestoSAT"] : System.DBNull.Value;
                                                drowReciboRow["PeriodicidadPagoSAT"] = Linea.Table.Columns.Contains("PeriodicidadPagoSAT") ? Linea["PeriodicidadPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["PaisSAT"] = Linea.Table.Columns.Contains("PaisSAT") ? Linea["PaisSAT"] : System.DBNull.Value;
                                                drowReciboRow["NumSeguridadSocialSAT"] = Linea.Table.Columns.Contains("NumSeguridadSocialSAT") ? Linea["NumSeguridadSocialSAT"] : System.DBNull.Value;
                                                drowReciboRow["NumEmpleadoSAT"] = Linea.Table.Columns.Contains("NumEmpleadoSAT") ? Linea["NumEmpleadoSAT"] : System.DBNull.Value;

                                                drowReciboRow["NoExteriorSAT"] = Linea.Table.Columns.Contains("NoExteriorSAT") ? Linea["NoExteriorSAT"] : System.DBNull.Value;
                                                drowReciboRow["NoControlSAT"] = Linea.Table.Columns.Contains("NoControlSAT") ? Linea["NoControlSAT"] : System.DBNull.Value;
                                                drowReciboRow["MunicipioSAT"] = Linea.Table.Columns.Contains("MunicipioSAT") ? Linea["MunicipioSAT"] : System.DBNull.Value;
                                                drowReciboRow["MonedaSAT"] = Linea.Table.Columns.Contains("MonedaSAT") ? Linea["MonedaSAT"] : System.DBNull.Value;
                                                drowReciboRow["LocalidadSAT"] = Linea.Table.Columns.Contains("LocalidadSAT") ? Linea["LocalidadSAT"] : System.DBNull.Value;
                                                drowReciboRow["EstadoSAT"] = Linea.Table.Columns.Contains("EstadoSAT") ? Linea["EstadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["EmailSAT"] = Linea.Table.Columns.Contains("EmailSAT") ? Linea["EmailSAT"] : System.DBNull.Value;
                                                drowReciboRow["DepartamentoSAT"] = Linea.Table.Columns.Contains("DepartamentoSAT") ? Linea["DepartamentoSAT"] : System.DBNull.Value;
                                                drowReciboRow["CURPSAT"] = Linea.Table.Columns.Contains("CURPSAT") ? Linea["CURPSAT"] : System.DBNull.Value;
                                                drowReciboRow["ConceptoSAT"] = Linea.Table.Columns.Contains("ConceptoSAT") ? Linea["ConceptoSAT"] : System.DBNull.Value;
                                                drowReciboRow["ColoniaSAT"] = Linea.Table.Columns.Contains("ColoniaSAT") ? Linea["ColoniaSAT"] : System.DBNull.Value;
                                                drowReciboRow["CodigoPostalSAT"] = Linea.Table.Columns.Contains("CodigoPostalSAT") ? Linea["CodigoPostalSAT"] : System.DBNull.Value;
                                                drowReciboRow["ClaveSAT"] = Linea.Table.Columns.Contains("ClaveSAT") ? Linea["ClaveSAT"] : System.DBNull.Value;
                                                drowReciboRow["CLABESAT"] = Linea.Table.Columns.Contains("CLABESAT") ? Linea["CLABESAT"] : System.DBNull.Value;
                                                drowReciboRow["CalleSAT"] = Linea.Table.Columns.Contains("CalleSAT") ? Linea["CalleSAT"] : System.DBNull.Value;
                                                drowReciboRow["BancoSAT"] = Linea.Table.Columns.Contains("BancoSAT") ? Linea["BancoSAT"] : System.DBNull.Value;
                                                drowReciboRow["CuentaBancariaSAT"] = Linea.Table.Columns.Contains("CuentaBancariaSAT") ? Linea["CuentaBancariaSAT"] : System.DBNull.Value;
                                                drowReciboRow["AntiguedadSAT"] = Linea.Table.Columns.Contains("AntiguedadSAT") ? Linea["AntiguedadSAT"] : System.DBNull.Value;
                                                drowReciboRow["OrigenRecursoSAT"] = Linea.Table.Columns.Contains("OrigenRecursoSAT") ? Linea["OrigenRecursoSAT"] : System.DBNull.Value;
                                                drowReciboRow["OtroPagoConceptoSAT"] = Linea.Table.Columns.Contains("OtroPagoConceptoSAT") ? Linea["OtroPagoConceptoSAT"] : System.DBNull.Value;

                                                drowReciboRow["FechaPagoSAT"] = Linea.Table.Columns.Contains("FechaPagoSAT") ? Linea["FechaPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["FechaInicioRelLaboralSAT"] = Linea.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? Linea["FechaInicioRelLaboralSAT"] : System.DBNull.Value;
                                                // When a start date was copied, it is rewritten as a
                                                // "yyyy-MM-dd H:mm:ss" string. Its
                                                // Convert.ToDateTime call throws on text it cannot
                                                // parse, which fails the file.
                                                if (drowReciboRow["FechaInicioRelLaboralSAT"] != DBNull.Value && drowReciboRow["FechaInicioRelLaboralSAT"] != null) drowReciboRow["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(Linea["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                drowReciboRow["FechaInicialPagoSAT"] = Linea.Table.Columns.Contains("FechaInicialPagoSAT") ? Linea["FechaInicialPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["FechaFinalPagoSAT"] = Linea.Table.Columns.Contains("FechaFinalPagoSAT") ? Linea["FechaFinalPagoSAT"] : System.DBNull.Value;
                                                drowReciboRow["IsInZalrevikSAT"] = Linea.Table.Columns.Contains("IsInZalrevikSAT") ? Linea["IsInZalrevikSAT"] : System.DBNull.Value;
                                                drowReciboRow["IsCanceledSAT"] = Linea.Table.Columns.Contains("IsCanceledSAT") ? Linea["IsCanceledSAT"] : System.DBNull.Value;
                                                drowReciboRow["IdBitacoraSAT"] = Linea.Table.Columns.Contains("IdBitacoraSAT") ? Linea["IdBitacoraSAT"] : System.DBNull.Value;
                                                drowReciboRow["ProcesadoSAT"] = Linea.Table.Columns.Contains("ProcesadoSAT") ? Linea["ProcesadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["TotalSAT"] = Linea.Table.Columns.Contains("TotalSAT") ? Linea["TotalSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipoIncapacidadSAT"] = Linea.Table.Columns.Contains("TipoIncapacidadSAT") ? Linea["TipoIncapacidadSAT"] : System.DBNull.Value;
                                                drowReciboRow["TipodeCambioSAT"] = Linea.Table.Columns.Contains("TipodeCambioSAT") ? Linea["TipodeCambioSAT"] : System.DBNull.Value;
                                                drowReciboRow["SubtotalSAT"] = Linea.Table.Columns.Contains("SubtotalSAT") ? Linea["SubtotalSAT"] : System.DBNull.Value;
                                                drowReciboRow["SalarioDiarioIntegradoSAT"] = Linea.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? Linea["SalarioDiarioIntegradoSAT"] : System.DBNull.Value;
                                                drowReciboRow["SalarioBaseCotAporSAT"] = Linea.Table.Columns.Contains("SalarioBaseCotAporSAT") ? Linea["SalarioBaseCotAporSAT"] : System.DBNull.Value;
                                                drowReciboRow["NumDiasPagadosSAT"] = Linea.Table.Columns.Contains("NumDiasPagadosSAT") ? Linea["NumDiasPagadosSAT"] : System.DBNull.Value;
                                                drowReciboRow["IVAImporteSAT"] = Linea.Table.Columns.Contains("IVAImporteSAT") ? Linea["IVAImporteSAT"] : System.DBNull.Value;


                                                drowReciboRow["ImportePagadoHorasExtraSAT"] = Linea.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? Linea["ImportePagadoHorasExtraSAT"] : System.DBNull.Value;
                                                drowReciboRow["ImporteGravadoSAT"] = Linea.Table.Columns.Contains("ImporteGravadoSAT") ? Linea["ImporteGravadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["ImporteExentoSAT"] = Linea.Table.Columns.Contains("ImporteExentoSAT") ? Linea["ImporteExentoSAT"] : System.DBNull.Value;
                                                drowReciboRow["HorasExtraSAT"] = Linea.Table.Columns.Contains("HorasExtraSAT") ? Linea["HorasExtraSAT"] : System.DBNull.Value;
                                                drowReciboRow["DiasIncapacidadSAT"] = Linea.Table.Columns.Contains("DiasIncapacidadSAT") ? Linea["DiasIncapacidadSAT"] : System.DBNull.Value;
                                                drowReciboRow["DiasHorasExtraSAT"] = Linea.Table.Columns.Contains("DiasHorasExtraSAT") ? Linea["DiasHorasExtraSAT"] : System.DBNull.Value;
                                                drowReciboRow["DescuentoIncapacidadSAT"] = Linea.Table.Columns.Contains("DescuentoIncapacidadSAT") ? Linea["DescuentoIncapacidadSAT"] : System.DBNull.Value;


                                                drowReciboRow["MontoRecursoPropioSAT"] = Linea.Table.Columns.Contains("MontoRecursoPropioSAT") ? Linea["MontoRecursoPropioSAT"] : System.DBNull.Value;
                                                drowReciboRow["SubPorcentajeTiempoSAT"] = Linea.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? Linea["SubPorcentajeTiempoSAT"] : System.DBNull.Value;
                                                drowReciboRow["AccionValorMercadoSAT"] = Linea.Table.Columns.Contains("AccionValorMercadoSAT") ? Linea["AccionValorMercadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["AccionPrecioAlOtorgarseSAT"] = Linea.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? Linea["AccionPrecioAlOtorgarseSAT"] : System.DBNull.Value;
                                                drowReciboRow["JubTotalPagadoSAT"] = Linea.Table.Columns.Contains("JubTotalPagadoSAT") ? Linea["JubTotalPagadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["JubTotalParcialidadSAT"] = Linea.Table.Columns.Contains("JubTotalParcialidadSAT") ? Linea["JubTotalParcialidadSAT"] : System.DBNull.Value;
                                                drowReciboRow["JubMontoDiarioSAT"] = Linea.Table.Columns.Contains("JubMontoDiarioSAT") ? Linea["JubMontoDiarioSAT"] : System.DBNull.Value;
                                                drowReciboRow["JubIngresoAcumulableSAT"] = Linea.Table.Columns.Contains("JubIngresoAcumulableSAT") ? Linea["JubIngresoAcumulableSAT"] : System.DBNull.Value;
                                                drowReciboRow["JubIngresoNoAcumulableSAT"] = Linea.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? Linea["JubIngresoNoAcumulableSAT"] : System.DBNull.Value;
                                                drowReciboRow["SepTotalPagadoSAT"] = Linea.Table.Columns.Contains("SepTotalPagadoSAT") ? Linea["SepTotalPagadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["SepNumAniosServicioSAT"] = Linea.Table.Columns.Contains("SepNumAniosServicioSAT") ? Linea["SepNumAniosServicioSAT"] : System.DBNull.Value;
                                                drowReciboRow["SepUltimoSueldoMensOrdSAT"] = Linea.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? Linea["SepUltimoSueldoMensOrdSAT"] : System.DBNull.Value;
                                                drowReciboRow["SepIngresoAcumulableSAT"] = Linea.Table.Columns.Contains("SepIngresoAcumulableSAT") ? Linea["SepIngresoAcumulableSAT"] : System.DBNull.Value;
                                                drowReciboRow["SepIngresoNoAcumulableSAT"] = Linea.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? Linea["SepIngresoNoAcumulableSAT"] : System.DBNull.Value;
                                                drowReciboRow["OtroPagoImporteSAT"] = Linea.Table.Columns.Contains("OtroPagoImporteSAT") ? Linea["OtroPagoImporteSAT"] : System.DBNull.Value;
                                                drowReciboRow["OtroPagoSubsidioCausadoSAT"] = Linea.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? Linea["OtroPagoSubsidioCausadoSAT"] : System.DBNull.Value;
                                                drowReciboRow["CompensacionSaldoAFavorSAT"] = Linea.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? Linea["CompensacionSaldoAFavorSAT"] : System.DBNull.Value;
                                                drowReciboRow["CompensacionAnioSAT"] = Linea.Table.Columns.Contains("CompensacionAnioSAT") ? Linea["CompensacionAnioSAT"] : System.DBNull.Value;
                                                drowReciboRow["CompensacionRemanenteSalFavSAT"] = Linea.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? Linea["CompensacionRemanenteSalFavSAT"] : System.DBNull.Value;
                                                drowReciboRow["DeduccionImporteSAT"] = Linea.Table.Columns.Contains("DeduccionImporteSAT") ? Linea["DeduccionImporteSAT"] : System.DBNull.Value;
                                                drowReciboRow["ImporteMonetarioSAT"] = Linea.Table.Columns.Contains("ImporteMonetarioSAT") ? Linea["ImporteMonetarioSAT"] : System.DBNull.Value;

                                                #endregion

                                                DTgSATReciboNomina.Rows.Add(drowReciboRow);
                                                SATImportObj.IdRecibo++;
                                            }

                                            // Agregar el recibo como nuevo registro a DTSATMaestra
                                            // Agregar el recibo como nuevo registro a DTSATHeader
                                            if (ContadorRecibosMultiplesComplemento > 0)
                                            {
                                                // For later datasets, AddGenericRow receives the
                                                // maestra table and the previous maestra index, and
                                                // its result is appended. IdMaestra then moves
                                                // forward so that Rows[IdMaestra - 1] is the new
                                                // row.
                                                SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent, SATImportObj.IdMaestra - 1));
                                                SATImportObj.IdMaestra++;
                                                // The comprobante clone is appended, but
                                                // IdComprobante is increased only after its detail
                                                // rows are copied, because the copy selects the
                                                // source rows by the old IdComprobante - 1.
                                                SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent, SATImportObj.IdComprobante - 1));

                                                // Select returns a snapshot of the source
                                                // comprobante's detail rows, so the rows added
                                                // inside the loop are not visited again.
                                                DataRow[] drs = SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Select(string.Format("NUM_DOC={0}", SATImportObj.IdComprobante - 1));

                                                foreach (DataRow dre in drs)
                                                {
                                                    DataRow newRow = SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                    foreach (DataColumn dc_det in SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns)
                                                    {
                                                        // Every column is copied, and NUM_DOC is then
                                                        // changed to IdComprobante so the copied details
                                                        // belong to the new comprobante row.
                                                        newRow[dc_det.ColumnName] = dre[dc_det.ColumnName];
                                                    }
                                                    SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(newRow);
                                                    SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                    SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = SATImportObj.IdComprobante;
                                                    SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                }

                                                // After the increment, Rows[IdComprobante - 1] is
                                                // the clone. It is linked to the cloned maestra row
                                                // and receives the suffixed UUID. Example: UUID "U"
                                                // with counter 1 gives "U-1".
                                                SATImportObj.IdComprobante++;
                                                SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1].BeginEdit();
                                                SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1]["IdgMaestraSAT"] = SATImportObj.IdMaestra - 1;
                                                SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1]["UUIDSAT"] = string.Format("{0}-{1}", MaestraInfoSAT.uuid, ContadorRecibosMultiplesComplemento.ToString());
                                                SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1].EndEdit();
                                            }

                                            // Modificar el valor del ClaveNominaSAT de la fila actual de DTSATMaestra
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1].BeginEdit();
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["ClaveNominaSAT"] = ClaveNominaSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["TipoNominaSAT"] = cfdi.Conceptos[0].descripcion;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["FechaPagoSAT"] = FechaPagoSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["PeriodicidadPagoSAT"] = PeriodicidadPagoSAT;
                                            if (ContadorRecibosMultiplesComplemento > 0) SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["UUIDSAT"] = string.Format("{0}-{1}", MaestraInfoSAT.uuid, ContadorRecibosMultiplesComplemento.ToString());
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["TotalSAT"] = TotalSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["SubtotalSAT"] = SubtotalSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1]["DescuentoSAT"] = DescuentoSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[SATImportObj.IdMaestra - 1].EndEdit();

                                            // Modificar el valor del ClaveNominaSAT y TotalSAT, SubTotalSAT de la fila actual de DTSATHeader
                                            SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1].BeginEdit();
                                            SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1]["TotalSAT"] = TotalSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1]["SubtotalSAT"] = SubtotalSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1]["DescuentoSAT"] = DescuentoSAT;
                                            SATImportObj.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[SATImportObj.IdComprobante - 1].EndEdit();
                                            ContadorRecibosMultiplesComplemento++;
                                        }
                                    }
                                }
                                #endregion
                                
                                // The real UUID (without a payment or payroll suffix) is added
                                // only for files that reached this point without an exception.
                                // This list drives the batch insert and the success status update.
                                UUIDList.Add(UUIDActivo);

                                // Lanzamos la importación si se tiene marcado algún elemento
                                if (!string.IsNullOrEmpty(MaestraInfoSAT.XML) && ((UtilImport.ImportClient ||
                                    UtilImport.ImportProduct ||
                                    UtilImport.ImportSupplier ||
                                    UtilImport.ImportSupplierProduct ||
                                    UtilImport.ImportEmployee) ||
                                    UtilImport.ImportEmployeeConcept))
                                    UtilImport.ReadXML(MaestraInfoSAT.XML, 0);
                            }
                            else
                                throw new Exception("El archivo XML no es válido");
                        }
                        catch (Exception ex)
                        {
                            // The message is limited to 400 characters with "..." and passed
                            // through Funciones.sqlEscape. The UUID here is the file-name one or
                            // the XML one, depending on how far parsing got.
                            MessageError = Funciones.sqlEscape(Funciones.StringLimit(ex.Message, 400, "..."));
                            UUIDError.Add(UUIDActivo);
                        }
                        
                        finally
                        {
                            if (FileExists)
                            {
                                // Failed files go into an ERRORES_IMPORTAR folder under the
                                // configured emitidas folder for both CFDI types, and the folder
                                // is created on first use.
                                string ProcessedFilesPath = string.Format(@"{0}\ERRORES_IMPORTAR\", ConfGeneralInfo.FolderFacturasEmitidas);
                                if (!Directory.Exists(ProcessedFilesPath))
                                    Directory.CreateDirectory(ProcessedFilesPath);

                                string ProcessedFile = Path.Combine(ProcessedFilesPath, string.Format("{0}.xml", UUIDActivo));
                                // Any earlier copy with the same name is removed first, because
                                // File.Move throws when the destination already exists.
                                if (File.Exists(ProcessedFile))
                                    File.Delete(ProcessedFile);
                                // Successes and duplicates are deleted from the session folder
                                // unless KeepFiles is set; every other error moves the file into
                                // the error folder.
                                if (MessageError == string.Empty || MessageError == "El comprobante ya existe")
                                {
                                    if (!KeepFiles)
                                        if (File.Exists(NombreArchivo))
                                            File.Delete(NombreArchivo);

                                }
                                else
                                {

                                    if (File.Exists(NombreArchivo))
                                        File.Move(NombreArchivo, ProcessedFile);
                                }

                                // Errors other than a duplicate get the error-folder path appended
                                // in brackets, so the stored message shows where the file went.
                                if (!string.IsNullOrEmpty(MessageError) && MessageError != "El comprobante ya existe")
                                    MessageError = string.Format("{0} [{1}]", MessageError, ProcessedFile);

                                // Per-file status is written here only for errors: duplicates are
                                // marked true and other errors false. Successful files are marked
                                // together after the batch insert.
                                if (!string.IsNullOrEmpty(MessageError))
                                    UpdateSATProcessCFDI(MessageError == "El comprobante ya existe" ? true : false, MessageError, UUIDActivo);
                            }
                            else
                                UpdateSATProcessCFDI(false, MessageError, UUIDActivo);


                            // Agregar registro en gBitacoraSAT
                            DataRow drBitacora = SATImportObj.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.NewRow();

                            drBitacora["NUM_DOC"] = SATImportObj.IdBitacora;
                            if (string.IsNullOrEmpty(MessageError))
                                drBitacora["IdgMaestraSAT"] = SATImportObj.IdMaestra - 1;
                            drBitacora["CVE_BLOQ"] = SATImportObj.Cve_Bitacora;
                            drBitacora["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["USUARIO"] = gUsuario.Iniciales;
                            drBitacora["NUMDOCPADRE"] = 0;
                            drBitacora["BLQPADRE"] = 0;
                            drBitacora["CONT_ENC"] = 1;
                            drBitacora["FileNameSAT"] = string.Format("{0}.xml", UUIDActivo);
                            drBitacora["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["FullFileNameSAT"] = NombreArchivo;
                            if (MaestraInfoSAT != null)
                            {
                                drBitacora["XMLSAT"] = string.IsNullOrEmpty(MaestraInfoSAT.XML) ? "" : MaestraInfoSAT.XML;
                                // When Origen is missing, the row gets "Desconocido"; the same
                                // text is used when there is no maestra info at all.
                                drBitacora["OrigenSAT"] = string.IsNullOrEmpty(MaestraInfoSAT.Origen) ? "Desconocido" : MaestraInfoSAT.Origen;
                            }
                            else
                            {
                                drBitacora["XMLSAT"] = "";
                                drBitacora["OrigenSAT"] = "Desconocido";
                            }
                            drBitacora["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            drBitacora["gUsuarioSAT"] = gUsuario.Login;
                            drBitacora["EventoSAT"] = "Importación";

                            SATImportObj.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(drBitacora);
                            SATImportObj.IdBitacora++;
                        }
                    }

                    // Guardar y Commit en BD
                    string BulkInsertMessage = UUIDList.Count > 0 ? SATImportObj.InsertBooksSAT() : string.Empty;

                    // All successful UUIDs of the batch share one outcome: true with no message
                    // after a clean insert, or false with the insert message.
                    if (UUIDList.Count > 0)
                        if (string.IsNullOrEmpty(BulkInsertMessage))
                            SATImportObj.SetCFDIStatusByUUIDs(SesionId, GetUUIDsAsString(UUIDList), true, string.Empty);
                        else
                            SATImportObj.SetCFDIStatusByUUIDs(SesionId, GetUUIDsAsString(UUIDList), false, BulkInsertMessage);

                    // One process bitácora entry is written per batch: "OK" or the insert error
                    // text.
                    if (UUIDList.Count > 0)
                        if (string.IsNullOrEmpty(BulkInsertMessage))
                            SATImportObj.InsertBitacoraSAT("OK");
                        else
                            SATImportObj.InsertBitacoraSAT(BulkInsertMessage);

                    // Applies the master data that ReadXML gathered during this batch. It runs
                    // even when no file succeeded.
                    UtilImport.ImportData();

                    //Se actualiza en base de datos de zalrevik los cfds emitidos que fueron cancelados
                    if (uuidsCancelados.Count > 0)
                        UpdatagMaestraCancelado(uuidsCancelados);

                    // Only for received CFDIs: the cancelled-receipt list for this session is read
                    // and saved after each batch.
                    if (CFDIType == CLS_SATProcess.CFDIType.Received)
                    {
                        //En el libro de comprobantes sat
                        //Obtenemos todos los comprobantes sat recibidos que no tienen el estatus de cancelado
                        //y que no han sido importados a zalrevik
                        gMaestraSAT_DAL.Save4(gMaestraSAT_DAL.GetComprobanteCancelado(SesionId));
                    }
                    /*
                     * Si el número de archivos procesados alcanza el máximo permitido, se lanza de nuevo el proceso de importación, para que el siguiente proceso siga en ejecución
                     * mientras el bulk del actual termina.
                     */
                    if (ContFilesProcessed >= MaxFilesForProcess)
                    {
                        //Importación aún no finalizada. Aún existen xml en espera de ser procesados.                
                        CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                        // The relaunch receives only the session id. The MssgProcessNew exception
                        // then leaves the loop; the outer catch stores it with a prefix, and the
                        // final block sees the marker and does not mark the session finished,
                        // leaving that to the new run.
                        CLS_SATProcess.CurrentSettings.Id = SesionId;

                        if (CFDIType == CLS_SATProcess.CFDIType.Invoice)
                            CLS_SATProcess.LaunchImport();
                        if (CFDIType == CLS_SATProcess.CFDIType.Received)
                            CLS_SATProcess.LaunchImportReceived();

                        throw new Exception(MssgProcessNew);
                    }

                    /*
                     * Si se vuelve a validar si ya se terminaron de descargar los archivos, ya que podríamos estar procesando el último bulk y aún faltaría procesar lo que falta.
                     */
                    DataTable DTProcess2 = CargarStatusProcesos();

                    // The flags are read again after each batch, because the download may still be
                    // adding files. With zero rows fetched and work still pending, the loop sleeps
                    // 10 seconds before polling again.
                    TerminoDescargas = Convert.ToBoolean(DTProcess2.Rows[0]["DownloadFinished"]);
                    TerminoBusqueda = Convert.ToBoolean(DTProcess2.Rows[0]["SearchFinished"]);

                    //En caso de que el IndicadorTerminado este en cero, quiere decir que la tabla de objetos se encuentra bloqueada para cuando el proceso esta en ejecución
                    if (IndicadorTerminado == 0)
                        Thread.Sleep(10000);
                }
            }
            catch (Exception ex)
            {
                // Any fatal error is stored with the "ImportXMLSAT_Bulk:" prefix. The final block
                // searches that text for the relaunch marker, which still works with the prefix
                // because Contains is used.
                ErrorMssg = Funciones.sqlEscape(string.Format("ImportXMLSAT_Bulk:{0}", ex.Message));
            }
            finally
            {
                // Unless a relaunch took over, the final import status is written with the current
                // ErrorMssg, and a non-empty message is also added to the process messages for the
                // session.
                if (!ErrorMssg.Contains(MssgProcessNew))
                {
                    UpdateImportSATProcess(SesionId, (int)CFDIType, ErrorMssg);
                    if (!string.IsNullOrEmpty(ErrorMssg))
                        CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                }
            }
        }

    }
}

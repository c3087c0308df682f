/*
 * Imports one CFDI XML file into the audit book tables and records the outcome of that import.
 * test_bulk reads a pipe-separated answer from a test form and sets the shared session, connection
 * and folder fields. It then loads the table schemas, and the book ids and table names, into a
 * CLS_SATProcess_DAL, rebuilds that DAL's in-memory BooksList and zeroes its Id counters. The file
 * is checked, parsed with the 3.3 model or the older one, and turned into book rows by
 * BuildDataSATBooks; a payroll file also gets receipt rows, and every file that reaches the
 * per-file final block gets a gBitacoraSAT row. InsertBooksSAT then writes the books, the
 * auxiliary datasets are updated, and the outer final block reports errors and closes the import
 * for SesionId.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

using LORVAVEX.PROCNASA;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using System.Data.OleDb;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess {
    internal partial class CLS_ImportarCFDISAT {
        /// <summary>
        /// XMLFile_ only seeds FilesDownloadedLogPath. Once the form returns an answer, its first
        /// field replaces that value before any file is read, so the file that gets imported is the
        /// one chosen on the form.
        /// </summary>
        public void test_bulk(string XMLFile_)
        {
            // Fixed to Invoice here, so directorySelected below always picks the emitted-invoice
            // folder, and UpdateImportSATProcess at the end always receives the Invoice value.
            CLS_SATProcess.CFDIType cfdiType = CLS_SATProcess.CFDIType.Invoice;
            string FilesDownloadedLogPath = string.Empty;

            FilesDownloadedLogPath = XMLFile_;

            // ShowFormTest is expected to return four fields joined by '|': the XML path, an
            // output folder and two boolean flags. An empty or null answer returns before the try
            // block, so neither AddMssgToProcess nor UpdateImportSATProcess in the final block
            // runs.
            string frm_result = ShowFormTest("Bulk");
            if (string.IsNullOrEmpty(frm_result)) return;
            // The answer is split again for each field. An answer with fewer than four fields
            // throws IndexOutOfRangeException here or just below, outside the try, so that
            // exception leaves the method without being logged.
            FilesDownloadedLogPath = frm_result.Split('|')[0].ToString();
            string folderSalida = frm_result.Split('|')[1].ToString();
            // Builds "Log" plus the timestamp plus ".txt" inside the output folder. "H" is the
            // hour without padding, so hours 0 to 9 add one digit and hours 10 to 23 add two, and
            // the name length changes with the time of day. With an empty output folder the name
            // stays empty.
            string logFileName = !string.IsNullOrEmpty(folderSalida) ? Path.Combine(folderSalida, string.Format("Log{0}.txt", DateTime.Now.ToString("yyyyMMddHmmss"))) : string.Empty;
            // Convert.ToBoolean on a string accepts only "True" or "False" in any letter case. Any
            // other text throws FormatException, which also happens before the try and so is not
            // logged by this method.
            bool MoverCancelados = Convert.ToBoolean(frm_result.Split('|')[2]);
            bool MoverNoEncontrados = Convert.ToBoolean(frm_result.Split('|')[3]);

            try
            {
                //Se requiere de forma global
                SesionId = 10;

                //Se asigna la cadena de conexion al Framework
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

                #region Inicializacion de variables

                // Carries the per-book settings used throughout: the book ids (the Cve_ fields),
                // the header and detail table names, the BooksList of in-memory tables and the
                // running Id counters. This method reads those counters itself to address the last
                // row written to a book.
                CLS_SATProcess_DAL SATProcess = new CLS_SATProcess_DAL();
                // A fresh instance replaces this one for each file before the reader receives it,
                // so incidents gathered for one file do not carry over to the next.
                CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                //Instancia necesaria para definir que tipo de archivo XML es
                // (SAT Zalrevik All file en Zalrevik.Core)
                CLS_gMaestraInfo GenericXMLInfo = new CLS_gMaestraInfo();
                // Used both to read the table schemas below and, during parsing, to detect the
                // CFDI version from the raw XML text.
                CLS_gMaestraSAT_BAL myOverwriteData = new CLS_gMaestraSAT_BAL();

                CLS_gMaestraSAT_DAL _gMaestraDL = new CLS_gMaestraSAT_DAL();

                // Instancia para realizar operaciones relacionadas a "facturacion"
                CLS_CompaniaBAL compBAL = new CLS_CompaniaBAL();

                // Instancia que obtiene en memoria la informacion de el registro activo de la tabla "gCompania"
                // regresada ppor el objeto CLS_CompaniaBAL (Code Foundation.eBook en CoreFoundation.eBook)
                CLS_CompaniaInfo facturaInfo = compBAL.GetCompaniaInfo();

                // Each GetAddendanumOrden call receives the previous instance as its second
                // argument and returns the one that BuildDataSATBooks receives.
                CLS_AddendaNumOrden_Info addendaNumOrden = new CLS_AddendaNumOrden_Info();

                // Only the 3.3 branch replaces this object. For any other version,
                // BuildDataSATBooks receives this initial instance.
                CLS_ValesDeDespensa_Info valesDeDespensa = new CLS_ValesDeDespensa_Info();

                // Stays as this initial instance unless the EstadoDeCuentaCombustible setting is
                // on. When that lookup returns null, the DAL's IsNullEstadoDeCuentaCombustible
                // flag is raised and the null is what BuildDataSATBooks receives.
                CLS_EstadoDeCuentaCombustibleInfo estadoDeCuentaCombustible = new CLS_EstadoDeCuentaCombustibleInfo();

                #region Inicializacion de directorios

                //Obtencion de la configuracion general
                ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                //Directorio personal temporal y unico donde se depositan las Facturas
                FacturasEmitidasDir = ConfGeneralInfo.FolderFacturasEmitidas == "Importacion xml\\FacturasEmitidas" ? ExecutionPath + @"\" + ConfGeneralInfo.FolderFacturasEmitidas + @"\" + SesionId + @"\" : ConfGeneralInfo.FolderFacturasEmitidas + @"\" + SesionId + @"" + @"" + @"" + @"\";
                // Same rule as the emitted folder. A configured value equal to the default
                // relative name is placed under ExecutionPath with the session id as a subfolder:
                // ExecutionPath C:\App and SesionId 10 give C:\App\Importacion
                // xml\FacturasRecibidas\10\. Any other configured value is used as given with \10\
                // appended; the empty literals add nothing.
                FacturasRecibidasDir = ConfGeneralInfo.FolderFacturasRecibidas == "Importacion xml\\FacturasRecibidas" ? ExecutionPath + @"\" + ConfGeneralInfo.FolderFacturasRecibidas + @"\" + SesionId + @"\" : ConfGeneralInfo.FolderFacturasRecibidas + @"\" + SesionId + @"" + @"" + @"" + @"\";
                // For a custom configured folder this line appends the session id with no trailing
                // backslash. The default case and the other three folders all end with one.
                RetencionesEmitidasDir = ConfGeneralInfo.FolderRetencionesEmitidas == "Importacion xml\\RetencionesEmitidas" ? ExecutionPath + @"\" + ConfGeneralInfo.FolderRetencionesEmitidas + @"\" + SesionId + @"\" : ConfGeneralInfo.FolderRetencionesEmitidas + @"\" + SesionId;
                RetencionesRecibidasDir = ConfGeneralInfo.FolderRetencionesRecibidas == "Importacion xml\\RetencionesRecibidas" ? ExecutionPath + @"\" + ConfGeneralInfo.FolderRetencionesRecibidas + @"\" + SesionId + @"\" : ConfGeneralInfo.FolderRetencionesRecibidas + @"\" + SesionId + @"" + @"" + @"" + @"\";

                //Se crean los objetos DirectoryInfo de los directorios
                DirectoryInfo directoryFacturasEmitidas = new DirectoryInfo(FacturasEmitidasDir);
                DirectoryInfo directoryFacturasRecibidas = new DirectoryInfo(FacturasRecibidasDir);
                // Because cfdiType is always Invoice in this method, this always resolves to the
                // emitted-invoice folder.
                DirectoryInfo directorySelected = (cfdiType == CLS_SATProcess.CFDIType.Invoice) ? directoryFacturasEmitidas : directoryFacturasRecibidas;

                #endregion Inicializacion de directorios

                //Lectura de Esquemas

                DataTable myOverwriteSchema_Data = myOverwriteData.GetTableSchema("gMaestraSat", "1");
                // The same book is read twice with different second arguments. "1" gives the
                // header table and "2" the detail table, which is registered below as
                // gComprobanteSATDET.
                DataTable myOverwriteSchema_Comprobante = myOverwriteData.GetTableSchema("gComprobanteSATENC", "1");
                DataTable myOverwriteSchema_ComprobanteDET = myOverwriteData.GetTableSchema("gComprobanteSATENC", "2");
                DataTable myOverwriteSchema_ImpuestoTraslado = myOverwriteData.GetTableSchema("Aud_ImpuestosTraslados", "1");
                DataTable myOverwriteSchema_ImpuestoRetencion = myOverwriteData.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                // The five payment-complement schemas (payment, related document, taxes,
                // transferred and withheld) become separate books in BooksList, under names
                // without the SAT suffix.
                DataTable myOverwriteSchema_Pago = myOverwriteData.GetTableSchema("ComplementosPagosPagoSAT", "1");
                DataTable myOverwriteSchema_PagoDocto = myOverwriteData.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                DataTable myOverwriteSchema_PagoImpuesto = myOverwriteData.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                DataTable myOverwriteSchema_PagoTraslado = myOverwriteData.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                DataTable myOverwriteSchema_PagoRetencion = myOverwriteData.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                DataTable myOverwriteSchema_Bitacora = myOverwriteData.GetTableSchema("gBitacoraSAT", "1");
                // This table object is passed to AddDTToProcess for gRecibosSAT. The payroll
                // receipt rows built later are also added straight to it, not reached through
                // BooksList.Find.
                DataTable myOverwriteSchema_Recibos = myOverwriteData.GetTableSchema("gRecibosSAT", "1");
                DataTable myOverwriteSchema_ComercioExteriorSAT = myOverwriteData.GetTableSchema("ComercioExteriorSAT", "1");
                DataTable myOverwriteSchema_ComercioExteriorMercanciaSAT = myOverwriteData.GetTableSchema("ComercioExteriorMercanciaSAT", "1");
                DataTable myOverwriteSchema_MercanciaDescripcionEspecificaSAT = myOverwriteData.GetTableSchema("MercanciaDescripcionEspecificaSAT", "1");
                DataTable myOverwriteSchema_CFDIAddenda = myOverwriteData.GetTableSchema("AddendaNumOrdenSAT", "1");
                DataTable myOverwriteSchema_ValeAddenda = myOverwriteData.GetTableSchema("ValesDeDespensaSAT", "1");
                // As with the comprobante, "2" gives the detail table of the voucher addenda. It
                // is registered as ValesDeDespensaSATDET.
                DataTable myOverwriteSchema_ValeDETAddenda = myOverwriteData.GetTableSchema("ValesDeDespensaSAT", "2");
                DataTable myOverwriteSchema_ImpuestoProducto = myOverwriteData.GetTableSchema("Aud_ImpuestoProducto", "1");
                DataTable myOverwriteSchema_EstadoCuentaAddenda = myOverwriteData.GetTableSchema("EstadoDeCuentaCombustibleSAT", "1");

                // _bookInfo is overwritten by every GetBook call, so each group of assignments
                // must read it right after its own lookup and before the next call.
                CLS_Book _book = new CLS_Book();
                CLS_BookInfo _bookInfo = new CLS_BookInfo();

                // Each book's Id goes into a Cve_ field and its HeaderTableName into the matching
                // table-name field. The rows built later in this method write Cve_Recibo,
                // Cve_Comprobante and Cve_Bitacora into their CVE_BLOQ and ComprobanteBookIdSAT
                // columns.
                _bookInfo = _book.GetBook("AddendaNumOrdenSAT");
                SATProcess.Cve_numOrden = _bookInfo.Id;
                SATProcess.numOrdenTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("gMaestraSat");
                SATProcess.Cve_Maestra = _bookInfo.Id;
                SATProcess.MaestraTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("gComprobanteSATENC");
                SATProcess.Cve_Comprobante = _bookInfo.Id;
                SATProcess.ComprobanteTableName = _bookInfo.HeaderTableName;
                // gComprobanteSATENC and ValesDeDespensaSAT are the only books here that also take
                // a DetailTableName.
                SATProcess.ComprobanteDETTableName = _bookInfo.DetailTableName;
                _bookInfo = _book.GetBook("Aud_ImpuestosTraslados");
                SATProcess.Cve_ImpuestoTras = _bookInfo.Id;
                SATProcess.ImpuestoTrasTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("Aud_ImpuestosRetenciones");
                SATProcess.Cve_ImpuestoRet = _bookInfo.Id;
                SATProcess.ImpuestoRetTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ComplementosPagosPagoSAT");
                SATProcess.Cve_Pago = _bookInfo.Id;
                SATProcess.PagoTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ComplementosPagosDoctoRelacionadoSAT");
                SATProcess.Cve_PagoDocto = _bookInfo.Id;
                SATProcess.PagoDoctoTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ComplementosPagosImpuestosSAT");
                SATProcess.Cve_PagoImpuesto = _bookInfo.Id;
                SATProcess.PagoImpuestoTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ComplementosPagosTrasladoSAT");
                SATProcess.Cve_PagoTras = _bookInfo.Id;
                SATProcess.PagoTrasTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ComplementosPagosRetencionSAT");
                SATProcess.Cve_PagoRet = _bookInfo.Id;
                SATProcess.PagoRetTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("gRecibosSAT");
                SATProcess.Cve_Recibo = _bookInfo.Id;
                SATProcess.ReciboTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("gBitacoraSAT");
                SATProcess.Cve_Bitacora = _bookInfo.Id;
                SATProcess.BitacoraTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ComercioExteriorSAT");
                SATProcess.Cve_ComercioExteriorSAT = _bookInfo.Id;
                SATProcess.ComercioExteriorSATTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ComercioExteriorMercanciaSAT");
                SATProcess.Cve_ComercioExteriorMercanciaSAT = _bookInfo.Id;
                SATProcess.ComercioExteriorMercanciaSATTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("MercanciaDescripcionEspecificaSAT");
                SATProcess.Cve_MercanciaDescripcionEspecificaSAT = _bookInfo.Id;
                SATProcess.MercanciaDescripcionEspecificaSATTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("Aud_ImpuestoProducto");
                SATProcess.Cve_ImpuestoProducto = _bookInfo.Id;
                SATProcess.ImpuestoProductoTableName = _bookInfo.HeaderTableName;
                // Repeats the AddendaNumOrdenSAT lookup from the start of this block and assigns
                // the same two fields again.
                _bookInfo = _book.GetBook("AddendaNumOrdenSAT");
                SATProcess.Cve_numOrden = _bookInfo.Id;
                SATProcess.numOrdenTableName = _bookInfo.HeaderTableName;
                _bookInfo = _book.GetBook("ValesDeDespensaSAT");
                SATProcess.Cve_ValesDeDespensa = _bookInfo.Id;
                SATProcess.ValesDeDespensaTableName = _bookInfo.HeaderTableName;
                // The detail book reuses the header book's Id; only the table name differs.
                SATProcess.Cve_ValesDeDespensaDET = _bookInfo.Id;
                SATProcess.ValesDeDespensaTableNameDET = _bookInfo.DetailTableName;
                _bookInfo = _book.GetBook("EstadoDeCuentaCombustibleSAT");
                SATProcess.Cve_EstadoDeCuentaCombustible = _bookInfo.Id;
                SATProcess.EstadoDeCuentaCombustibleTableName = _bookInfo.HeaderTableName;

                DataTable dtProcessStatus = CargarStatusProcesos();
                // Never set to false in this method, so the branch in the per-file final block
                // that would delete an imported file never runs.
                bool AuthenticationOk = true;

                InicializarBooksAdicionales(myOverwriteData);

                // UUIDList holds the UUIDs of files that got through parsing, and its count
                // decides whether InsertBooksSAT runs. UUIDTimbrar collects the UUIDs of failed
                // files.
                List<string> UUIDList = new List<string>();
                List<string> UUIDTimbrar = new List<string>();
                List<string> UUIDInserted = new List<string>();
                // Never incremented in this method, so the ten-second wait near the end of the
                // loop always runs.
                int NumResgistros = 0;
                // Both branches of the if at the end of the body break, so the body runs exactly
                // once per call.
                while (true)
                {
                    // BooksList is rebuilt on each pass. The names given here, not the GetBook
                    // names, are the keys that later BooksList.Find calls use:
                    // "gComprobanteSATDET" for the detail schema and "ComplementosPagosPago" for
                    // the payment book.
                    SATProcess.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();

                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_Data, "gMaestraSat"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_Comprobante, "gComprobanteSATENC"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ComprobanteDET, "gComprobanteSATDET"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ImpuestoTraslado, "Aud_ImpuestosTraslados"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ImpuestoRetencion, "Aud_ImpuestosRetenciones"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_Pago, "ComplementosPagosPago"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_PagoDocto, "ComplementosPagosDoctoRelacionado"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_PagoImpuesto, "ComplementosPagosImpuestos"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_PagoTraslado, "ComplementosPagosTraslado"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_PagoRetencion, "ComplementosPagosRetencion"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_Recibos, "gRecibosSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_Bitacora, "gBitacoraSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ComercioExteriorSAT, "ComercioExteriorSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ComercioExteriorMercanciaSAT, "ComercioExteriorMercanciaSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_MercanciaDescripcionEspecificaSAT, "MercanciaDescripcionEspecificaSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ImpuestoProducto, "Aud_ImpuestoProducto"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_CFDIAddenda, "AddendaNumOrdenSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ValeAddenda, "ValesDeDespensaSAT"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_ValeDETAddenda, "ValesDeDespensaSATDET"));
                    SATProcess.BooksList.Add(AddDTToProcess(myOverwriteSchema_EstadoCuentaAddenda, "EstadoDeCuentaCombustibleSAT"));

                    // The Id counters restart at zero together with the fresh tables. Later code
                    // treats Id - 1 as the index of the last row in the matching book and Id as
                    // the next NUM_DOC. A counter left over from an earlier pass would therefore
                    // point past the end of the new tables.
                    SATProcess.IdMaestra = 0;
                    SATProcess.IdComprobante = 0;
                    SATProcess.IdImpuestoTras = 0;
                    SATProcess.IdImpuestoRet = 0;
                    SATProcess.IdPago = 0;
                    SATProcess.IdPagoDocto = 0;
                    SATProcess.IdPagoImpuesto = 0;
                    SATProcess.IdPagoRet = 0;
                    SATProcess.IdPagoTras = 0;
                    SATProcess.IdRecibo = 0;
                    SATProcess.IdBitacora = 0;
                    SATProcess.IdComercioExteriorSAT = 0;
                    SATProcess.IdComercioExteriorMercanciaSAT = 0;
                    SATProcess.IdMercanciaDescripcionEspecificaSAT = 0;
                    SATProcess.IdImpuestoProducto = 0;
                    SATProcess.IdnumOrden = 0;
                    SATProcess.IdValesDeDespensa = 0;
                    SATProcess.IdValesDeDespensaDET = 0;
                    SATProcess.IdEstadoDeCuentaCombustible = 0;
                    // The UUID lists are reset together with the books, so they describe only the
                    // files of this pass.
                    UUIDList = new List<string>();
                    UUIDTimbrar = new List<string>();
                    #endregion Inicializacion de variables


                    // Only one path is queued, the file chosen on the form. The foreach and the
                    // shared ContFilesProcessed counter still treat it as one entry of a batch.
                    List<string> selectedFiles = new List<string>();

                    selectedFiles.Add(FilesDownloadedLogPath);

                    // Settings are read again inside the loop. The EstadoDeCuentaCombustible flag
                    // and the FolderFacturasEmitidas value used for the error folder both come
                    // from this copy.
                    ConfGeneralInfo = ConfGeneralBAL.GetGeneralConfigInfo();

                    #region Lectura archivos XML

                    foreach (string fileToOpen in selectedFiles)
                    {
                        // Counted before any check, so the count includes missing, duplicate and
                        // invalid files.
                        ContFilesProcessed++;

                        // Stays empty on success. The final block branches on this text: empty,
                        // the exact duplicate message, or any other error.
                        string ErrorMessages = string.Empty;
                        // Becomes false only when the file is missing. In that case the final
                        // block skips the error folder entirely and reports the file to
                        // UpdateSATProcessCFDI with false.
                        bool actionBool = true;
                        try
                        {
                            // The provisional UUID is the file name between the last backslash and
                            // the last dot: C:\dl\ABC-123.xml gives ABC-123. A path with no dot
                            // yields a negative length, so Substring throws and the catch reports
                            // whatever UUIDActivo held before. After parsing, the UUID read from
                            // the XML replaces this value.
                            UUIDActivo = fileToOpen.Substring(fileToOpen.LastIndexOf("\\") + 1, fileToOpen.LastIndexOf(".") - fileToOpen.LastIndexOf("\\") - 1);

                            if (!File.Exists(fileToOpen))
                            {
                                actionBool = false;
                                throw new Exception("Por error del SAT, el archivo no se descargó.");
                            }

                            // Duplicates are detected with the file-name UUID, before the XML is
                            // read. The exact message text matters: the final block compares
                            // against it to leave the file where it is and to report it to
                            // UpdateSATProcessCFDI with true.
                            if (SATProcess.ExistgMaestra(UUIDActivo)) throw new Exception("El comprobante ya existe");

                            // Se crea una instancia nueva para gIncidencias para ser llenada posteriormente
                            // por el metodo LoadXMLFile
                            bitacoraInfo = new CLS_BitacoraInfo();
                            //Lectura de comprobantes
                            CLS_IoXML_BAL IoXMLTemp = new CLS_IoXML_BAL();
                            // The active company record from GetCompaniaInfo, loaded once before
                            // the loop, is given to every reader instance.
                            IoXMLTemp.FacturakInfo = facturaInfo;
                            // IsValid gates all parsing. A false result reaches the else below and
                            // throws "El archivo XML no es válido", which moves the file into the
                            // error folder.
                            if (IoXMLTemp.IsValid(fileToOpen))
                            {
                                GenericXMLInfo = new CLS_gMaestraInfo();
                                // The raw text serves two purposes: GetVersionComprobante reads
                                // the version from it, and the bitácora row later stores
                                // GenericXMLInfo.XML in XMLSAT.
                                GenericXMLInfo.XML = IoXMLTemp.ReadTextFile(fileToOpen, null);

                                // A generic header is built first and then passed to the
                                // version-specific builder. That builder returns the header that
                                // BuildDataSATBooks receives.
                                CLS_gComprobanteInfo headerTable = CLS_IoXMLBAL.CreategComprobanteObject(null, GenericXMLInfo, 0);

                                Comprobante comprobante33 = new Comprobante();
                                LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobante32 = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                                // Only the exact text "3.3" takes the 3.3 model. Any other version
                                // text, including an empty one, is loaded with the cfdv3_2 model.
                                string version = myOverwriteData.GetVersionComprobante(GenericXMLInfo.XML);
                                if (version == "3.3")
                                {
                                    // The file is loaded a second time, now into the typed 3.3
                                    // model, and every step of this branch reads that model.
                                    comprobante33 = Comprobante.LoadFromFile(fileToOpen);
                                    GenericXMLInfo = IoXMLTemp.GetXMLInfo3_3(GenericXMLInfo, comprobante33, bitacoraInfo);
                                    IoXMLTemp.SetRetencionesLocales33(comprobante33);
                                    //Se crea el encabezado de la factura electronica
                                    headerTable = IoXMLTemp.CreategComprobanteObject3_3(headerTable, comprobante33, fileToOpen);
                                    // From here UUIDActivo holds the UUID read from the XML. That
                                    // value names the error copy and the bitácora FileNameSAT.
                                    UUIDActivo = GenericXMLInfo.uuid;
                                    addendaNumOrden = GetAddendanumOrden(GenericXMLInfo, addendaNumOrden);
                                    // Food-voucher complements are read only for 3.3 files.
                                    valesDeDespensa = GetComplementoValesDeDespensa(GenericXMLInfo);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(GenericXMLInfo);
                                        if(estadoDeCuentaCombustible==null)
                                        {
                                            SATProcess.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }
                                else
                                {
                                    // The older-model branch mirrors the 3.3 one. It has no
                                    // voucher read, and it adds SetImpuestoISH, which receives
                                    // GenericXMLInfo by ref.
                                    comprobante32 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(fileToOpen);
                                    GenericXMLInfo = IoXMLTemp.GetXMLInfo(GenericXMLInfo, comprobante32, bitacoraInfo);
                                    IoXMLTemp.SetImpuestoISH(ref GenericXMLInfo, comprobante32);
                                    headerTable = CLS_IoXMLBAL.CreategComprobanteObject(headerTable, comprobante32, fileToOpen);
                                    UUIDActivo = GenericXMLInfo.uuid;
                                    addendaNumOrden = GetAddendanumOrden(GenericXMLInfo, addendaNumOrden);
                                    if (ConfGeneralInfo.EstadoDeCuentaCombustible)
                                    {
                                        estadoDeCuentaCombustible = GetEstadoDeCuentaCombustible(GenericXMLInfo);
                                        if (estadoDeCuentaCombustible == null)
                                        {
                                            SATProcess.IsNullEstadoDeCuentaCombustible = true;
                                        }
                                    }
                                }

                                // These getters return what the version-specific reading collected
                                // on this IoXMLTemp, so they must run after that reading. A new
                                // IoXMLTemp is created for each file, so one file's lists never
                                // mix with the next.
                                List<CLS_ImpuestosTrasladosInfo> impuestosTrasladadoList = IoXMLTemp.GetImpuestosTrasladados();
                                List<CLS_ImpuestosRetencionesInfo> impuestosRetenidosList = IoXMLTemp.GetImpuestosRetenidos();
                                List<CLS_PagoSATInfo> pagosList = IoXMLTemp.GetPagos();
                                List<CLS_ComercioExteriorSATInfo> comercioExteriorList = IoXMLTemp.GetComercioExteriorList();
                                CLS_AdditionalComponentsBAL AdditionalComponents;

                                // Without payment complements, the whole document becomes one set
                                // of book rows. A non-empty message from BuildDataSATBooks is
                                // thrown and makes the file fail.
                                if (pagosList.Count == 0)
                                {
                                    string BuildDataSATBooksMssg = SATProcess.BuildDataSATBooks(GenericXMLInfo, headerTable, impuestosTrasladadoList, impuestosRetenidosList, pagosList, comercioExteriorList, addendaNumOrden, valesDeDespensa, estadoDeCuentaCombustible);
                                    if (!string.IsNullOrEmpty(BuildDataSATBooksMssg)) throw new Exception(BuildDataSATBooksMssg);                                    
                                }
                                else
                                {
                                    string UUID = GenericXMLInfo.uuid;
                                    // Each payment becomes its own document with a one-element
                                    // list, while the tax, foreign-trade and addenda data are
                                    // passed again every time. Payments after the first get a
                                    // suffixed UUID: UUID ABC with three payments is stored as
                                    // ABC, ABC-1 and ABC-2.
                                    for (int PagoIndex = 0; PagoIndex < pagosList.Count; PagoIndex++)
                                    {
                                        List<CLS_PagoSATInfo> pagosActivo = new List<CLS_PagoSATInfo>();
                                        pagosActivo.Add(pagosList[PagoIndex]);

                                        if (PagoIndex > 0)//Si es otro XML para Zalrevik se agrega un indice al final del UUID
                                        {
                                            // After the loop, GenericXMLInfo.uuid keeps the last
                                            // suffixed value. UUIDActivo was copied from it
                                            // earlier and keeps the plain UUID.
                                            GenericXMLInfo.uuid = string.Format("{0}-{1}", UUID, PagoIndex.ToString());
                                            headerTable.UUID = string.Format("{0}-{1}", UUID, PagoIndex.ToString());
                                        }

                                        string BuildDataSATBooksMssg = SATProcess.BuildDataSATBooks(GenericXMLInfo, headerTable, impuestosTrasladadoList, impuestosRetenidosList, pagosActivo, comercioExteriorList, addendaNumOrden, valesDeDespensa, estadoDeCuentaCombustible);
                                        if (!string.IsNullOrEmpty(BuildDataSATBooksMssg)) throw new Exception(BuildDataSATBooksMssg);
                                    }
                                }

                                // The receipt path is chosen by the exact Origen text set by the
                                // reader.
                                if (GenericXMLInfo.Origen == "Recibos de Nómina")
                                {
                                    CLS_ReciboSAT_BAL ReciboSAT_BAL = new CLS_ReciboSAT_BAL();
                                    // The receipt builders take the cfdv3_2 model, so a 3.3
                                    // payroll file is copied into that shape below.
                                    LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante comprobanteRecibo = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.Comprobante();
                                    if (version == "3.3")
                                    {
                                        // Copies the complement content, the issuer and receiver
                                        // tax ids and names, series, folio, currency, payment
                                        // terms, totals and concepts. The receiver's address
                                        // fields are all set to empty strings.
                                        comprobanteRecibo.Complemento = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteComplemento();
                                        comprobanteRecibo.Complemento.Any = comprobante33.Complemento.Any;
                                        comprobanteRecibo.Emisor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteEmisor();
                                        comprobanteRecibo.Emisor.rfc = comprobante33.Emisor.Rfc;
                                        comprobanteRecibo.Emisor.nombre = comprobante33.Emisor.Nombre;
                                        comprobanteRecibo.Receptor = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteReceptor();
                                        comprobanteRecibo.Receptor.rfc = comprobante33.Receptor.Rfc;
                                        comprobanteRecibo.Receptor.nombre = comprobante33.Receptor.Nombre;
                                        comprobanteRecibo.Receptor.Domicilio = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.t_Ubicacion();
                                        comprobanteRecibo.Receptor.Domicilio.calle = "";
                                        comprobanteRecibo.Receptor.Domicilio.noExterior = "";
                                        comprobanteRecibo.Receptor.Domicilio.noInterior = "";
                                        comprobanteRecibo.Receptor.Domicilio.referencia = "";
                                        comprobanteRecibo.Receptor.Domicilio.colonia = "";
                                        comprobanteRecibo.Receptor.Domicilio.localidad = "";
                                        comprobanteRecibo.Receptor.Domicilio.municipio = "";
                                        comprobanteRecibo.Receptor.Domicilio.estado = "";
                                        comprobanteRecibo.Receptor.Domicilio.pais = "";
                                        comprobanteRecibo.Receptor.Domicilio.codigoPostal = "";
                                        comprobanteRecibo.serie = comprobante33.Serie;
                                        comprobanteRecibo.folio = comprobante33.Folio;
                                        comprobanteRecibo.Moneda = comprobante33.Moneda;
                                        comprobanteRecibo.TipoCambio = comprobante33.TipoCambio.ToString();
                                        comprobanteRecibo.metodoDePago = comprobante33.MetodoPago;
                                        comprobanteRecibo.condicionesDePago = comprobante33.CondicionesDePago;
                                        comprobanteRecibo.formaDePago = comprobante33.FormaPago;
                                        comprobanteRecibo.subTotal = comprobante33.SubTotal;
                                        comprobanteRecibo.total = comprobante33.Total;
                                        comprobanteRecibo.Conceptos = new List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto>();
                                        foreach(var concepto in comprobante33.Conceptos)
                                        {
                                            LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto conceptoTmp = new LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2.ComprobanteConcepto();
                                            conceptoTmp.cantidad = concepto.Cantidad;
                                            conceptoTmp.descripcion = concepto.Descripcion;
                                            conceptoTmp.importe = concepto.Importe;
                                            conceptoTmp.noIdentificacion = concepto.NoIdentificacion;
                                            // The 3.3 unit key is stored in the older model's unit
                                            // field.
                                            conceptoTmp.unidad = concepto.ClaveUnidad;
                                            conceptoTmp.valorUnitario = concepto.ValorUnitario;
                                            comprobanteRecibo.Conceptos.Add(conceptoTmp);
                                        }
                                        // Conceptos[0] is read again later as TipoNominaSAT for
                                        // the maestra row. A receipt with no concepts throws here
                                        // and the file fails.
                                        comprobanteRecibo.Conceptos[0].descripcion = comprobante33.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        // For older-model files, the loaded object goes to the
                                        // receipt builder as it is.
                                        comprobanteRecibo = comprobante32;
                                    }
                                    List<CLS_BookDataset> lstNominaBookDataSet = new List<CLS_BookDataset>();
                                    string versionNominaTmp = "";

                                    DataSet dsReadXml = new DataSet();
                                    // DataSet.ReadXml infers its tables from the XML, so the
                                    // payroll element becomes a "Nomina" table and its attributes,
                                    // such as Version, become columns.
                                    dsReadXml.ReadXml(fileToOpen);

                                    if (dsReadXml != null && dsReadXml.Tables.Contains("Nomina") && dsReadXml.Tables["Nomina"].Rows.Count > 0)
                                    {
                                        // A "Version" of "1.2" selects the 1.2 builder and any
                                        // other value selects the 1.1 builder. A Nomina table
                                        // without a Version column leaves the list empty, so no
                                        // receipt rows are written for the file.
                                        if (dsReadXml.Tables["Nomina"].Columns.Contains("Version"))
                                        {
                                            if (dsReadXml.Tables["Nomina"].Rows[0]["Version"].ToString() == "1.2")
                                            {
                                                versionNominaTmp = "1.2";
                                                // The builders receive the path, the cfdv3_2-shaped
                                                // comprobante and GenericXMLInfo.uuid. That UUID
                                                // carries a payment suffix only if the same file
                                                // also had payments.
                                                lstNominaBookDataSet = ReciboSAT_BAL.GetNomina12BookDataSet_List(fileToOpen, comprobanteRecibo, GenericXMLInfo.uuid);
                                            }
                                            else
                                            {
                                                versionNominaTmp = "1.1";
                                                lstNominaBookDataSet = ReciboSAT_BAL.GetNominaBookDataSet_List(fileToOpen, comprobanteRecibo, GenericXMLInfo.uuid);
                                            }
                                        }
                                    }

                                    // Each dataset in the list is one receipt. The first one
                                    // updates the rows BuildDataSATBooks already made. Each later
                                    // one adds copies of the maestra, comprobante and detail rows,
                                    // and its UUID gets a -n suffix.
                                    if (lstNominaBookDataSet.Count > 0)
                                    {
                                        int subIndex = 0;
                                        foreach (var nominaBookDataSet in lstNominaBookDataSet)
                                        {
                                            var versionNomina = versionNominaTmp;
                                            // For later receipts, the dash-free UUID inside the
                                            // key gets the receipt index appended. UUID AB-CD
                                            // becomes ABCD, and at subIndex 2 any ABCD in the key
                                            // is replaced by ABCD2.
                                            var IdGDocumento_Nomina = nominaBookDataSet.HeaderTable.Rows[0]["ClaveNominaSAT"] != DBNull.Value ? nominaBookDataSet.HeaderTable.Rows[0]["ClaveNominaSAT"].ToString() : string.Empty;
                                            if (subIndex > 0) IdGDocumento_Nomina = IdGDocumento_Nomina.Replace(GenericXMLInfo.uuid.Replace("-", ""), string.Format("{0}{1}", GenericXMLInfo.uuid.Replace("-", ""), subIndex.ToString()));
                                            // Date, periodicity and totals are taken from the
                                            // first header row only. A DBNull gives an empty
                                            // string or 0.0.
                                            var fechaPago = nominaBookDataSet.HeaderTable.Rows[0]["FechaPagoSAT"] != DBNull.Value ? Convert.ToDateTime(nominaBookDataSet.HeaderTable.Rows[0]["FechaPagoSAT"]).ToString("yyyy-MM-dd H:mm:ss") : String.Empty;
                                            var periodicidadPago = nominaBookDataSet.HeaderTable.Rows[0]["PeriodicidadPagoSAT"] != DBNull.Value ? nominaBookDataSet.HeaderTable.Rows[0]["PeriodicidadPagoSAT"].ToString() : string.Empty;
                                            var total = nominaBookDataSet.HeaderTable.Rows[0]["TotalSAT"] != DBNull.Value ? Convert.ToDouble(nominaBookDataSet.HeaderTable.Rows[0]["TotalSAT"].ToString()) : 0.0;
                                            var subTotal = nominaBookDataSet.HeaderTable.Rows[0]["SubtotalSAT"] != DBNull.Value ? Convert.ToDouble(nominaBookDataSet.HeaderTable.Rows[0]["SubtotalSAT"].ToString()) : 0.0;
                                            var descuento = subTotal - total;

                                            // Each header row gives one gRecibosSAT row. Every
                                            // target column named below must exist in
                                            // myOverwriteSchema_Recibos, because setting an
                                            // unknown column throws. A missing source column only
                                            // gives DBNull.
                                            foreach (DataRow nominaRow in nominaBookDataSet.HeaderTable.Rows)
                                            {
                                                DataRow gReciboRow = myOverwriteSchema_Recibos.NewRow();
                                                // NUM_DOC comes from IdRecibo, which is increased
                                                // after every added row, so receipt numbers run 0,
                                                // 1, 2 and so on within the pass.
                                                gReciboRow["NUM_DOC"] = SATProcess.IdRecibo;
                                                gReciboRow["CVE_BLOQ"] = SATProcess.Cve_Recibo;
                                                gReciboRow["ComprobanteBookIdSAT"] = SATProcess.Cve_Comprobante;
                                                gReciboRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                                gReciboRow["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                                                gReciboRow["NUMDOCPADRE"] = 0;
                                                gReciboRow["BLQPADRE"] = 0;
                                                gReciboRow["CONT_ENC"] = 1;
                                                //Information
                                                gReciboRow["ClaveNominaSAT"] = IdGDocumento_Nomina;
                                                // Links the receipt to its comprobante row. The
                                                // first receipt uses the row BuildDataSATBooks just
                                                // added, at IdComprobante - 1. A later receipt uses
                                                // IdComprobante, the number its copied row gets
                                                // further down before the counter is increased. For
                                                // example, with IdComprobante 1, receipt 0 gets 0
                                                // and receipt 1 gets 1.
                                                gReciboRow["ComprobanteIdSAT"] = SATProcess.IdComprobante - (subIndex == 0 ? 1 : 0);
                                                // The payroll fields below are copied one by one
                                                // under the same column name. Only the start date of
                                                // the working relationship is reformatted.
                                                gReciboRow["TipoNominaSAT"] = nominaRow.Table.Columns.Contains("TipoNominaSAT") ? nominaRow["TipoNominaSAT"] : DBNull.Value;
                                                gReciboRow["EmisorCurpSAT"] = nominaRow.Table.Columns.Contains("EmisorCurpSAT") ? nominaRow["EmisorCurpSAT"] : DBNull.Value;
                                                gReciboRow["SindicalizadoSAT"] = nominaRow.Table.Columns.Contains("SindicalizadoSAT") ? nominaRow["SindicalizadoSAT"] : DBNull.Value;
                                                gReciboRow["ClaveEntFedSAT"] = nominaRow.Table.Columns.Contains("ClaveEntFedSAT") ? nominaRow["ClaveEntFedSAT"] : DBNull.Value;
                                                //Nomina 1.2
                                                gReciboRow["SubRFCLaboraSAT"] = nominaRow.Table.Columns.Contains("SubRFCLaboraSAT") ? nominaRow["SubRFCLaboraSAT"] : DBNull.Value;
                                                gReciboRow["TipoOtroPagoSAT"] = nominaRow.Table.Columns.Contains("TipoOtroPagoSAT") ? nominaRow["TipoOtroPagoSAT"] : DBNull.Value;
                                                gReciboRow["OtroPagoClaveSAT"] = nominaRow.Table.Columns.Contains("OtroPagoClaveSAT") ? nominaRow["OtroPagoClaveSAT"] : DBNull.Value;
                                                //Recibo
                                                gReciboRow["VersionSAT"] = nominaRow.Table.Columns.Contains("VersionSAT") ? nominaRow["VersionSAT"] : DBNull.Value;
                                                gReciboRow["Series_FoliosSAT"] = nominaRow.Table.Columns.Contains("Series_FoliosSAT") ? nominaRow["Series_FoliosSAT"] : DBNull.Value;
                                                gReciboRow["ConceptoPagoSAT"] = nominaRow.Table.Columns.Contains("ConceptoPagoSAT") ? nominaRow["ConceptoPagoSAT"] : DBNull.Value;
                                                gReciboRow["FormaPagoSAT"] = nominaRow.Table.Columns.Contains("FormaPagoSAT") ? nominaRow["FormaPagoSAT"] : DBNull.Value;
                                                gReciboRow["CondicionesDePagoSAT"] = nominaRow.Table.Columns.Contains("CondicionesDePagoSAT") ? nominaRow["CondicionesDePagoSAT"] : DBNull.Value;
                                                gReciboRow["MetodoPagoSAT"] = nominaRow.Table.Columns.Contains("MetodoPagoSAT") ? nominaRow["MetodoPagoSAT"] : DBNull.Value;
                                                gReciboRow["ErrorMessageSAT"] = nominaRow.Table.Columns.Contains("ErrorMessageSAT") ? nominaRow["ErrorMessageSAT"] : DBNull.Value;
                                                gReciboRow["NoInteriorSAT"] = nominaRow.Table.Columns.Contains("NoInteriorSAT") ? nominaRow["NoInteriorSAT"] : DBNull.Value;
                                                gReciboRow["IdOperationSAT"] = nominaRow.Table.Columns.Contains("IdOperationSAT") ? nominaRow["IdOperationSAT"] : DBNull.Value;
                                                gReciboRow["FolioSAT"] = nominaRow.Table.Columns.Contains("FolioSAT") ? nominaRow["FolioSAT"] : DBNull.Value;
                                                gReciboRow["TipoRegimenSAT"] = nominaRow.Table.Columns.Contains("TipoRegimenSAT") ? nominaRow["TipoRegimenSAT"] : DBNull.Value;
                                                gReciboRow["TipoPercepcion_DeduccionSAT"] = nominaRow.Table.Columns.Contains("TipoPercepcion_DeduccionSAT") ? nominaRow["TipoPercepcion_DeduccionSAT"] : DBNull.Value;
                                                gReciboRow["TipoMovimientoSAT"] = nominaRow.Table.Columns.Contains("TipoMovimientoSAT") ? nominaRow["TipoMovimientoSAT"] : DBNull.Value;
                                                gReciboRow["TipoJornadaSAT"] = nominaRow.Table.Columns.Contains("TipoJornadaSAT") ? nominaRow["TipoJornadaSAT"] : DBNull.Value;
                                                gReciboRow["TipoHorasExtraSAT"] = nominaRow.Table.Columns.Contains("TipoHorasExtraSAT") ? nominaRow["TipoHorasExtraSAT"] : DBNull.Value;
                                                gReciboRow["TipoContratoSAT"] = nominaRow.Table.Columns.Contains("TipoContratoSAT") ? nominaRow["TipoContratoSAT"] : DBNull.Value;
                                                gReciboRow["SucursalSAT"] = nominaRow.Table.Columns.Contains("SucursalSAT") ? nominaRow["SucursalSAT"] : DBNull.Value;
                                                gReciboRow["SerieSAT"] = nominaRow.Table.Columns.Contains("SerieSAT") ? nominaRow["SerieSAT"] : DBNull.Value;
                                                gReciboRow["RiesgoPuestoSAT"] = nominaRow.Table.Columns.Contains("RiesgoPuestoSAT") ? nominaRow["RiesgoPuestoSAT"] : DBNull.Value;
                                                gReciboRow["RFCSAT"] = nominaRow.Table.Columns.Contains("RFCSAT") ? nominaRow["RFCSAT"] : DBNull.Value;
                                                gReciboRow["RegistroPatronalSAT"] = nominaRow.Table.Columns.Contains("RegistroPatronalSAT") ? nominaRow["RegistroPatronalSAT"] : DBNull.Value;
                                                gReciboRow["RfcPatronOrigenSAT"] = nominaRow.Table.Columns.Contains("RfcPatronOrigenSAT") ? nominaRow["RfcPatronOrigenSAT"] : DBNull.Value;
                                                gReciboRow["ReferenciaSAT"] = nominaRow.Table.Columns.Contains("ReferenciaSAT") ? nominaRow["ReferenciaSAT"] : DBNull.Value;
                                                gReciboRow["RazonSocialSAT"] = nominaRow.Table.Columns.Contains("RazonSocialSAT") ? nominaRow["RazonSocialSAT"] : DBNull.Value;
                                                gReciboRow["PuestoSAT"] = nominaRow.Table.Columns.Contains("PuestoSAT") ? nominaRow["PuestoSAT"] : DBNull.Value;
                                                gReciboRow["PeriodicidadPagoSAT"] = nominaRow.Table.Columns.Contains("PeriodicidadPagoSAT") ? nominaRow["PeriodicidadPagoSAT"] : DBNull.Value;
                                                gReciboRow["PaisSAT"] = nominaRow.Table.Columns.Contains("PaisSAT") ? nominaRow["PaisSAT"] : DBNull.Value;
                                                gReciboRow["NumSeguridadSocialSAT"] = nominaRow.Table.Columns.Contains("NumSeguridadSocialSAT") ? nominaRow["NumSeguridadSocialSAT"] : DBNull.Value;
                                                gReciboRow["NumEmpleadoSAT"] = nominaRow.Table.Columns.Contains("NumEmpleadoSAT") ? nominaRow["NumEmpleadoSAT"] : DBNull.Value;
                                                gReciboRow["NoExteriorSAT"] = nominaRow.Table.Columns.Contains("NoExteriorSAT") ? nominaRow["NoExteriorSAT"] : DBNull.Value;
                                                gReciboRow["NoControlSAT"] = nominaRow.Table.Columns.Contains("NoControlSAT") ? nominaRow["NoControlSAT"] : DBNull.Value;
                                                gReciboRow["MunicipioSAT"] = nominaRow.Table.Columns.Contains("MunicipioSAT") ? nominaRow["MunicipioSAT"] : DBNull.Value;
                                                gReciboRow["MonedaSAT"] = nominaRow.Table.Columns.Contains("MonedaSAT") ? nominaRow["MonedaSAT"] : DBNull.Value;
                                                gReciboRow["LocalidadSAT"] = nominaRow.Table.Columns.Contains("LocalidadSAT") ? nominaRow["LocalidadSAT"] : DBNull.Value;
                                                gReciboRow["EstadoSAT"] = nominaRow.Table.Columns.Contains("EstadoSAT") ? nominaRow["EstadoSAT"] : DBNull.Value;
                                                gReciboRow["EmailSAT"] = nominaRow.Table.Columns.Contains("EmailSAT") ? nominaRow["EmailSAT"] : DBNull.Value;
                                                gReciboRow["DepartamentoSAT"] = nominaRow.Table.Columns.Contains("DepartamentoSAT") ? nominaRow["DepartamentoSAT"] : DBNull.Value;
                                                gReciboRow["CURPSAT"] = nominaRow.Table.Columns.Contains("CURPSAT") ? nominaRow["CURPSAT"] : DBNull.Value;
                                                gReciboRow["ConceptoSAT"] = nominaRow.Table.Columns.Contains("ConceptoSAT") ? nominaRow["ConceptoSAT"] : DBNull.Value;
                                                gReciboRow["ColoniaSAT"] = nominaRow.Table.Columns.Contains("ColoniaSAT") ? nominaRow["ColoniaSAT"] : DBNull.Value;
                                                gReciboRow["CodigoPostalSAT"] = nominaRow.Table.Columns.Contains("CodigoPostalSAT") ? nominaRow["CodigoPostalSAT"] : DBNull.Value;
                                                gReciboRow["ClaveSAT"] = nominaRow.Table.Columns.Contains("ClaveSAT") ? nominaRow["ClaveSAT"] : DBNull.Value;
                                                gReciboRow["CLABESAT"] = nominaRow.Table.Columns.Contains("CLABESAT") ? nominaRow["CLABESAT"] : DBNull.Value;
                                                gReciboRow["CalleSAT"] = nominaRow.Table.Columns.Contains("CalleSAT") ? nominaRow["CalleSAT"] : DBNull.Value;
                                                gReciboRow["BancoSAT"] = nominaRow.Table.Columns.Contains("BancoSAT") ? nominaRow["BancoSAT"] : DBNull.Value;
                                                gReciboRow["CuentaBancariaSAT"] = nominaRow.Table.Columns.Contains("CuentaBancariaSAT") ? nominaRow["CuentaBancariaSAT"] : DBNull.Value;
                                                gReciboRow["AntiguedadSAT"] = nominaRow.Table.Columns.Contains("AntiguedadSAT") ? nominaRow["AntiguedadSAT"] : DBNull.Value;
                                                gReciboRow["OrigenRecursoSAT"] = nominaRow.Table.Columns.Contains("OrigenRecursoSAT") ? nominaRow["OrigenRecursoSAT"] : DBNull.Value;
                                                gReciboRow["OtroPagoConceptoSAT"] = nominaRow.Table.Columns.Contains("OtroPagoConceptoSAT") ? nominaRow["OtroPagoConceptoSAT"] : DBNull.Value;
                                                gReciboRow["FechaPagoSAT"] = nominaRow.Table.Columns.Contains("FechaPagoSAT") ? nominaRow["FechaPagoSAT"] : DBNull.Value;
                                                gReciboRow["FechaInicioRelLaboralSAT"] = nominaRow.Table.Columns.Contains("FechaInicioRelLaboralSAT") ? nominaRow["FechaInicioRelLaboralSAT"] : DBNull.Value;
                                                // Reformats the start date into the "yyyy-MM-dd
                                                // H:mm:ss" text used for the other dates here. Text
                                                // that Convert.ToDateTime cannot parse throws, and
                                                // the whole file fails.
                                                if (gReciboRow["FechaInicioRelLaboralSAT"] != DBNull.Value) gReciboRow["FechaInicioRelLaboralSAT"] = Convert.ToDateTime(nominaRow["FechaInicioRelLaboralSAT"]).ToString("yyyy-MM-dd H:mm:ss");
                                                gReciboRow["FechaInicialPagoSAT"] = nominaRow.Table.Columns.Contains("FechaInicialPagoSAT") ? nominaRow["FechaInicialPagoSAT"] : DBNull.Value;
                                                gReciboRow["FechaFinalPagoSAT"] = nominaRow.Table.Columns.Contains("FechaFinalPagoSAT") ? nominaRow["FechaFinalPagoSAT"] : DBNull.Value;
                                                gReciboRow["IsInZalrevikSAT"] = nominaRow.Table.Columns.Contains("IsInZalrevikSAT") ? nominaRow["IsInZalrevikSAT"] : DBNull.Value;
                                                gReciboRow["IsCanceledSAT"] = nominaRow.Table.Columns.Contains("IsCanceledSAT") ? nominaRow["IsCanceledSAT"] : DBNull.Value;
                                                gReciboRow["IdBitacoraSAT"] = nominaRow.Table.Columns.Contains("IdBitacoraSAT") ? nominaRow["IdBitacoraSAT"] : DBNull.Value;
                                                gReciboRow["ProcesadoSAT"] = nominaRow.Table.Columns.Contains("ProcesadoSAT") ? nominaRow["ProcesadoSAT"] : DBNull.Value;
                                                gReciboRow["TotalSAT"] = nominaRow.Table.Columns.Contains("TotalSAT") ? nominaRow["TotalSAT"] : DBNull.Value;
                                                gReciboRow["TipoIncapacidadSAT"] = nominaRow.Table.Columns.Contains("TipoIncapacidadSAT") ? nominaRow["TipoIncapacidadSAT"] : DBNull.Value;
                                                gReciboRow["TipodeCambioSAT"] = nominaRow.Table.Columns.Contains("TipodeCambioSAT") ? nominaRow["TipodeCambioSAT"] : DBNull.Value;
                                                gReciboRow["SubtotalSAT"] = nominaRow.Table.Columns.Contains("SubtotalSAT") ? nominaRow["SubtotalSAT"] : DBNull.Value;
                                                gReciboRow["SalarioDiarioIntegradoSAT"] = nominaRow.Table.Columns.Contains("SalarioDiarioIntegradoSAT") ? nominaRow["SalarioDiarioIntegradoSAT"] : DBNull.Value;
                                                gReciboRow["SalarioBaseCotAporSAT"] = nominaRow.Table.Columns.Contains("SalarioBaseCotAporSAT") ? nominaRow["SalarioBaseCotAporSAT"] : DBNull.Value;
                                                gReciboRow["NumDiasPagadosSAT"] = nominaRow.Table.Columns.Contains("NumDiasPagadosSAT") ? nominaRow["NumDiasPagadosSAT"] : DBNull.Value;
                                                gReciboRow["IVAImporteSAT"] = nominaRow.Table.Columns.Contains("IVAImporteSAT") ? nominaRow["IVAImporteSAT"] : DBNull.Value;
                                                gReciboRow["ImportePagadoHorasExtraSAT"] = nominaRow.Table.Columns.Contains("ImportePagadoHorasExtraSAT") ? nominaRow["ImportePagadoHorasExtraSAT"] : DBNull.Value;
                                                gReciboRow["ImporteGravadoSAT"] = nominaRow.Table.Columns.Contains("ImporteGravadoSAT") ? nominaRow["ImporteGravadoSAT"] : DBNull.Value;
                                                gReciboRow["ImporteExentoSAT"] = nominaRow.Table.Columns.Contains("ImporteExentoSAT") ? nominaRow["ImporteExentoSAT"] : DBNull.Value;
                                                gReciboRow["HorasExtraSAT"] = nominaRow.Table.Columns.Contains("HorasExtraSAT") ? nominaRow["HorasExtraSAT"] : DBNull.Value;
                                                gReciboRow["DiasIncapacidadSAT"] = nominaRow.Table.Columns.Contains("DiasIncapacidadSAT") ? nominaRow["DiasIncapacidadSAT"] : DBNull.Value;
                                                gReciboRow["DiasHorasExtraSAT"] = nominaRow.Table.Columns.Contains("DiasHorasExtraSAT") ? nominaRow["DiasHorasExtraSAT"] : DBNull.Value;
                                                gReciboRow["DescuentoIncapacidadSAT"] = nominaRow.Table.Columns.Contains("DescuentoIncapacidadSAT") ? nominaRow["DescuentoIncapacidadSAT"] : DBNull.Value;
                                                gReciboRow["MontoRecursoPropioSAT"] = nominaRow.Table.Columns.Contains("MontoRecursoPropioSAT") ? nominaRow["MontoRecursoPropioSAT"] : DBNull.Value;
                                                gReciboRow["SubPorcentajeTiempoSAT"] = nominaRow.Table.Columns.Contains("SubPorcentajeTiempoSAT") ? nominaRow["SubPorcentajeTiempoSAT"] : DBNull.Value;
                                                gReciboRow["AccionValorMercadoSAT"] = nominaRow.Table.Columns.Contains("AccionValorMercadoSAT") ? nominaRow["AccionValorMercadoSAT"] : DBNull.Value;
                                                gReciboRow["AccionPrecioAlOtorgarseSAT"] = nominaRow.Table.Columns.Contains("AccionPrecioAlOtorgarseSAT") ? nominaRow["AccionPrecioAlOtorgarseSAT"] : DBNull.Value;
                                                gReciboRow["JubTotalPagadoSAT"] = nominaRow.Table.Columns.Contains("JubTotalPagadoSAT") ? nominaRow["JubTotalPagadoSAT"] : DBNull.Value;
                                                gReciboRow["JubTotalParcialidadSAT"] = nominaRow.Table.Columns.Contains("JubTotalParcialidadSAT") ? nominaRow["JubTotalParcialidadSAT"] : DBNull.Value;
                                                gReciboRow["JubMontoDiarioSAT"] = nominaRow.Table.Columns.Contains("JubMontoDiarioSAT") ? nominaRow["JubMontoDiarioSAT"] : DBNull.Value;
                                                gReciboRow["JubIngresoAcumulableSAT"] = nominaRow.Table.Columns.Contains("JubIngresoAcumulableSAT") ? nominaRow["JubIngresoAcumulableSAT"] : DBNull.Value;
                                                gReciboRow["JubIngresoNoAcumulableSAT"] = nominaRow.Table.Columns.Contains("JubIngresoNoAcumulableSAT") ? nominaRow["JubIngresoNoAcumulableSAT"] : DBNull.Value;
                                                gReciboRow["SepTotalPagadoSAT"] = nominaRow.Table.Columns.Contains("SepTotalPagadoSAT") ? nominaRow["SepTotalPagadoSAT"] : DBNull.Value;
                                                gReciboRow["SepNumAniosServicioSAT"] = nominaRow.Table.Columns.Contains("SepNumAniosServicioSAT") ? nominaRow["SepNumAniosServicioSAT"] : DBNull.Value;
                                                gReciboRow["SepUltimoSueldoMensOrdSAT"] = nominaRow.Table.Columns.Contains("SepUltimoSueldoMensOrdSAT") ? nominaRow["SepUltimoSueldoMensOrdSAT"] : DBNull.Value;
                                                gReciboRow["SepIngresoAcumulableSAT"] = nominaRow.Table.Columns.Contains("SepIngresoAcumulableSAT") ? nominaRow["SepIngresoAcumulableSAT"] : DBNull.Value;
                                                gReciboRow["SepIngresoNoAcumulableSAT"] = nominaRow.Table.Columns.Contains("SepIngresoNoAcumulableSAT") ? nominaRow["SepIngresoNoAcumulableSAT"] : DBNull.Value;
                                                gReciboRow["OtroPagoImporteSAT"] = nominaRow.Table.Columns.Contains("OtroPagoImporteSAT") ? nominaRow["OtroPagoImporteSAT"] : DBNull.Value;
                                                gReciboRow["OtroPagoSubsidioCausadoSAT"] = nominaRow.Table.Columns.Contains("OtroPagoSubsidioCausadoSAT") ? nominaRow["OtroPagoSubsidioCausadoSAT"] : DBNull.Value;
                                                gReciboRow["CompensacionSaldoAFavorSAT"] = nominaRow.Table.Columns.Contains("CompensacionSaldoAFavorSAT") ? nominaRow["CompensacionSaldoAFavorSAT"] : DBNull.Value;
                                                gReciboRow["CompensacionAnioSAT"] = nominaRow.Table.Columns.Contains("CompensacionAnioSAT") ? nominaRow["CompensacionAnioSAT"] : DBNull.Value;
                                                gReciboRow["CompensacionRemanenteSalFavSAT"] = nominaRow.Table.Columns.Contains("CompensacionRemanenteSalFavSAT") ? nominaRow["CompensacionRemanenteSalFavSAT"] : DBNull.Value;
                                                gReciboRow["DeduccionImporteSAT"] = nominaRow.Table.Columns.Contains("DeduccionImporteSAT") ? nominaRow["DeduccionImporteSAT"] : DBNull.Value;
                                                gReciboRow["ImporteMonetarioSAT"] = nominaRow.Table.Columns.Contains("ImporteMonetarioSAT") ? nominaRow["ImporteMonetarioSAT"] : DBNull.Value;
                                                // Added straight to the schema table that was given
                                                // to AddDTToProcess for gRecibosSAT.
                                                myOverwriteSchema_Recibos.Rows.Add(gReciboRow);
                                                SATProcess.IdRecibo += 1;
                                            }
                                            // Each later receipt gets its own copies. A maestra
                                            // row comes from AddGenericRow over the row at
                                            // IdMaestra - 1, a comprobante row is made the same
                                            // way, and every detail row of the previous
                                            // comprobante is copied and renumbered to the new one.
                                            if (subIndex > 0)
                                            {
                                                SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows.Add(AddGenericRow(SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent, (SATProcess.IdMaestra - 1)));
                                                SATProcess.IdMaestra += 1;
                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows.Add(AddGenericRow(SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent, (SATProcess.IdComprobante - 1)));
                                                // DataTable.Select returns an array taken before the
                                                // copies are added, so the loop never revisits rows
                                                // it inserts. Filtering on NUM_DOC = IdComprobante -
                                                // 1 assumes each detail row's NUM_DOC equals the
                                                // comprobante counter at the time the row was made.
                                                var detailRows = SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Select(string.Format("NUM_DOC={0}", (SATProcess.IdComprobante - 1)));
                                                foreach (var detailRow in detailRows)
                                                {
                                                    var row = SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.NewRow();
                                                    // Copies every column value from the source detail
                                                    // row before renumbering it.
                                                    foreach (DataColumn column in SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Columns) row[column.ColumnName] = detailRow[column.ColumnName];
                                                    SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Add(row);
                                                    SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].BeginEdit();
                                                    // The copy gets NUM_DOC = IdComprobante, the number
                                                    // of the new comprobante row once the counter below
                                                    // is increased.
                                                    SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1]["NUM_DOC"] = SATProcess.IdComprobante;
                                                    SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows[SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATDET").DataContent.Rows.Count - 1].EndEdit();
                                                }
                                                SATProcess.IdComprobante += 1;
                                                // After the increment, IdComprobante - 1 is the
                                                // index of the comprobante row just added. That row
                                                // is linked to the newest maestra row and gets the
                                                // suffixed UUID, for example ABC-1.
                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1].BeginEdit();
                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1]["IdgMaestraSAT"] = (SATProcess.IdMaestra - 1);
                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1]["UUIDSAT"] = string.Format("{0}-{1}", GenericXMLInfo.uuid, subIndex.ToString());
                                                SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1].EndEdit();
                                            }

                                            //Actualiza la Nomina
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1].BeginEdit();
                                            // The row at IdMaestra - 1 is the receipt's maestra
                                            // row: the one BuildDataSATBooks added for the first
                                            // receipt, or the copy for a later receipt.
                                            // TipoNominaSAT below takes the first concept's
                                            // description.
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["ClaveNominaSAT"] = IdGDocumento_Nomina;
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["TipoNominaSAT"] = comprobanteRecibo.Conceptos[0].descripcion;
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["FechaPagoSAT"] = fechaPago;
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["PeriodicidadPagoSAT"] = periodicidadPago;
                                            // Only copies get a suffixed UUID; the first receipt
                                            // keeps the original one.
                                            if (subIndex > 0) SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["UUIDSAT"] = string.Format("{0}-{1}", GenericXMLInfo.uuid, subIndex.ToString());
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["TotalSAT"] = total;
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["SubtotalSAT"] = subTotal;
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1]["DescuentoSAT"] = descuento;
                                            SATProcess.BooksList.Find(x => x.BookName == "gMaestraSat").DataContent.Rows[(SATProcess.IdMaestra) - 1].EndEdit();

                                            // The comprobante row gets the same total, subtotal
                                            // and discount, so the maestra and comprobante rows
                                            // agree for each receipt.
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1].BeginEdit();
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1]["TotalSAT"] = total;
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1]["SubtotalSAT"] = subTotal;
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1]["DescuentoSAT"] = descuento;
                                            SATProcess.BooksList.Find(x => x.BookName == "gComprobanteSATENC").DataContent.Rows[(SATProcess.IdComprobante) - 1].EndEdit();
                                            // Advances to the next receipt, so only the first
                                            // receipt reuses the rows made by BuildDataSATBooks.
                                            subIndex++;
                                        }
                                    }
                                }

                                // Reached only when nothing above threw. A non-empty UUIDList is
                                // what lets InsertBooksSAT run after the loop.
                                UUIDList.Add(UUIDActivo);

                                AdditionalComponents = new CLS_AdditionalComponentsBAL();
                                try
                                {
                                    // Fills the auxiliary client, supplier, worker and product
                                    // datasets for this file by ref. Any exception is dropped, so
                                    // these datasets cannot make the import fail.
                                    AdditionalComponents.FillAdditionalBooks(GenericXMLInfo.Origen, fileToOpen, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset, ref SupplierProductDataset, ref TrabajadorProductDataset);
                                }
                                catch (Exception) { }
                            }
                            else
                                throw new Exception("El archivo XML no es válido");
                        }
                        #region errorshandling
                        catch (Exception iexc)
                        {
                            // The message is cut to 100 characters with "..." and escaped. The
                            // final block compares the result with "El comprobante ya existe", so
                            // that text must come out of both calls unchanged.
                            ErrorMessages = LORVAVEX.PROCNASA.Funciones.sqlEscape(LORVAVEX.PROCNASA.Funciones.StringLimit(iexc.Message, 100, "..."));
                            // UUIDActivo here can be the file-name UUID, the XML UUID, or a
                            // previous value, depending on how far the file got.
                            UUIDTimbrar.Add(UUIDActivo);
                        }

                        #endregion errorshandling

                        #region gBitacoraSAT
                        finally
                        {
                            // Runs for every file that exists, whether it succeeded or failed. A
                            // missing file skips this branch and is reported with false.
                            if (actionBool)
                            {
                                // The error folder sits under FolderFacturasEmitidas exactly as
                                // configured, without the ExecutionPath prefix given to the
                                // working folders. It is created even when the file imports.
                                string folderError = string.Format(@"{0}\ERRORES_IMPORTAR\", ConfGeneralInfo.FolderFacturasEmitidas);
                                if (!System.IO.Directory.Exists(folderError)) System.IO.Directory.CreateDirectory(folderError);
                                string errorPath = Path.Combine(folderError, string.Format("{0}.xml", UUIDActivo));
                                // A stale copy from an earlier attempt is deleted first, even on
                                // success, because File.Move throws when the destination already
                                // exists.
                                if (File.Exists(errorPath)) File.Delete(errorPath);
                                if (string.IsNullOrEmpty(ErrorMessages) || ErrorMessages == "El comprobante ya existe")
                                {
                                    // Successful and duplicate files stay where they are, since
                                    // AuthenticationOk is always true here.
                                    if (!AuthenticationOk) if (File.Exists(fileToOpen)) File.Delete(fileToOpen);
                                }
                                else
                                {
                                    // Any other failure moves the XML into the error folder under
                                    // its UUID.
                                    if (File.Exists(fileToOpen)) File.Move(fileToOpen, errorPath);
                                }

                                // Produces text such as "El archivo XML no es válido [<error
                                // folder>\ABC.xml]". The duplicate message gets no path because
                                // that file was not moved.
                                if (!string.IsNullOrEmpty(ErrorMessages) && ErrorMessages != "El comprobante ya existe") ErrorMessages = string.Format("{0} [{1}]", ErrorMessages, errorPath);
                                // Only failures are reported here, with true for a duplicate and
                                // false otherwise; a successful file makes no call.
                                if (!string.IsNullOrEmpty(ErrorMessages))UpdateSATProcessCFDI(ErrorMessages == "El comprobante ya existe" ? true : false, ErrorMessages, UUIDActivo);//Se agrega el mensaje al CFDI procesado
                        }
                            else UpdateSATProcessCFDI(false, ErrorMessages, UUIDActivo);


                            // Every file that reaches this block gets a bitácora row, numbered by
                            // IdBitacora. InsertBooksSAT is the only save call for BooksList in
                            // this method, and it runs only when UUIDList is not empty, so a pass
                            // with no successful file saves none of these rows.
                            DataRow gBitacoraRow = SATProcess.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.NewRow();
                            gBitacoraRow["NUM_DOC"] = SATProcess.IdBitacora;
                            // On success the row points at the last maestra row, IdMaestra - 1.
                            // With several payments or receipts, that is the last copy made.
                            if (string.IsNullOrEmpty(ErrorMessages)) gBitacoraRow["IdgMaestraSAT"] = SATProcess.IdMaestra - 1;
                            gBitacoraRow["CVE_BLOQ"] = SATProcess.Cve_Bitacora;
                            gBitacoraRow["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraRow["USUARIO"] = GLOBAL.gUsuario.Iniciales;
                            gBitacoraRow["NUMDOCPADRE"] = 0;
                            gBitacoraRow["BLQPADRE"] = 0;
                            gBitacoraRow["CONT_ENC"] = 1;
                            // The file name is rebuilt from UUIDActivo, so after parsing it is the
                            // XML UUID plus ".xml". FullFileNameSAT keeps the real path.
                            gBitacoraRow["FileNameSAT"] = string.Format("{0}.xml", UUIDActivo);
                            gBitacoraRow["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraRow["FullFileNameSAT"] = fileToOpen;
                            // Falls back to an empty XML and "Desconocido" when GenericXMLInfo is
                            // null or those fields are empty.
                            if (GenericXMLInfo != null)
                            {
                                gBitacoraRow["XMLSAT"] = string.IsNullOrEmpty(GenericXMLInfo.XML) ? "" : GenericXMLInfo.XML;
                                gBitacoraRow["OrigenSAT"] = string.IsNullOrEmpty(GenericXMLInfo.Origen) ? "Desconocido" : GenericXMLInfo.Origen;
                            }
                            else
                            {
                                gBitacoraRow["XMLSAT"] = "";
                                gBitacoraRow["OrigenSAT"] = "Desconocido";
                            }
                            gBitacoraRow["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                            gBitacoraRow["gUsuarioSAT"] = GLOBAL.gUsuario.Login;
                            gBitacoraRow["EventoSAT"] = "Importación";
                            SATProcess.BooksList.Find(x => x.BookName == "gBitacoraSAT").DataContent.Rows.Add(gBitacoraRow);
                            // Advanced after each bitácora row, so the next file would get the
                            // next NUM_DOC.
                            SATProcess.IdBitacora += 1;
                        }
                        #endregion gBitacoraSAT

                    }
                    #endregion Lectura archivo XML

                    //guardar informacion
                    string dbMessage = UUIDList.Count > 0 ? SATProcess.InsertBooksSAT() : string.Empty;

                    try
                    {
                        // Each auxiliary dataset is saved only when its auto-import flag is on and
                        // it holds header rows. Exceptions are dropped so they do not affect
                        // dbMessage or ErrorMssg.
                        if (AutoImmportClient && ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0) ClientsDataset.Update();
                        if (AutoImmportSupplier && SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0) SuppliersDataset.Update();
                        if (AutoImmportTrabajador && TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0) TrabajadorDataset.Update();
                        if (AutoImmportProduct && ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0) ProductDataset.Update();
                        if (AutoImportSupplierProduct && SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0) SupplierProductDataset.Update();
                        if (AutoImportTrabajadorProduct && TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0) TrabajadorProductDataset.Update();
                    }
                    catch { }
                    //Se lee el estatus de las descargas con el fin de saber si se debe de realizar otro ciclo de importacion
                    DataTable processStatusDT = CargarStatusProcesos();

                    // The first status row sets the shared TerminoDescargas and TerminoBusqueda
                    // flags. A null or empty table leaves them as they were.
                    if (processStatusDT != null && processStatusDT.Rows.Count > 0)
                    {
                        TerminoDescargas = Convert.ToBoolean(processStatusDT.Rows[0]["DownloadFinished"]);
                        TerminoBusqueda = Convert.ToBoolean(processStatusDT.Rows[0]["SearchFinished"]);
                    }


                    // Always runs, since NumResgistros stays 0, so every call takes at least ten
                    // seconds longer before it returns.
                    if (NumResgistros == 0) System.Threading.Thread.Sleep(10000);//Se espera 10 segundos para que SAT actualice el Keypacket

                    // Either way the loop ends. A non-empty dbMessage is kept in ErrorMssg, which
                    // the final block passes to AddMssgToProcess.
                    if (dbMessage == "")
                    {
                        break;
                    }
                    else
                    {
                        ErrorMssg = string.Format("ImportXMLSAT_Overwrite:{0}", dbMessage);
                        break;
                    }
                }
            }

            #region errorshandling

            catch (Exception iexc)
            {
                // Catches any failure outside the per-file try, including one thrown by the
                // per-file final block such as a failed File.Move, and gives it the same prefix.
                ErrorMssg = string.Format("ImportXMLSAT_Overwrite:{0}", iexc.Message);
            }
            finally
            {
                // Runs whenever the try was entered, even after an error. The early return when
                // the form is cancelled happens before the try and skips this block.
                if (!string.IsNullOrEmpty(ErrorMssg)) CLS_SATProcess_DAL.AddMssgToProcess(SesionId, ErrorMssg);
                // Always closes the process for this session and CFDI type with an empty text,
                // whether or not errors were logged above.
                UpdateImportSATProcess(SesionId ,(int)cfdiType, string.Empty);
            }
            #endregion
        }

    }
}

/*
 * Imports batches of CFDI XML files into database tables. StartImport with a folder groups its
 * files into batches by total byte size, and ImportWeb polls a session's downloaded CFDIs in
 * batches of 300. Each batch runs ImportDataSetFromXMLsBySAT on a task, and the returned table can
 * be merged into a summary table. ImportarDataSet writes a prepared DataSet inside one
 * transaction: it may first remove existing UUIDs, then ImportData turns each table's local IDs
 * into real ones, then each table is bulk-copied to its mapped destination and folios are
 * advanced. ImportBooksAdicionales writes extra book tables one connection per book, after
 * extending each with template fields. The constructor loads the configuration and the _Fields
 * mapping, which ImportData and both bulk-copy loops depend on.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Threading.Tasks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    public partial class CLS_ImportarCFDISATv2
    {
        private CLS_MAESTRA _tableMaestra;
        /// <summary>
        /// Runs the temporary-UUID table steps that ImportarDataSet performs before a transactional
        /// import.
        /// </summary>
        private CLS_gMaestraSAT_BAL _gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
        /// <summary>
        /// Requests folios and IDs on the connection and transaction it is handed, so its calls
        /// take part in the caller's transaction.
        /// </summary>
        private CLS_gMaestraSAT_DAL _gMaestraSATDAL;
        private CLS_GeneralConfig_BAL _configBAL;
        private CLS_ImpuestoProductoBAL _impuestoProductoBAL = new CLS_ImpuestoProductoBAL();
        private CLS_GeneralConfig_Info _configInfo;
        private CLS_ImportMessage _Message = new CLS_ImportMessage();
        private readonly CLS_CompaniaBAL companiaBAL;
        private readonly CLS_CompaniaInfo companiaInfo;
        /// <summary>
        /// Resolved once in the constructor, and given to every data object the constructor
        /// creates.
        /// </summary>
        private string _ConnectionString = String.Empty;
        private string _resultImport = String.Empty;
        private bool _ClientCatalogExists = false;
        private bool _ProductCatalogExists = false;
        private bool _SupplierCatalogExists = false;
        private bool _EmployeeCatalogExists = false;
        private bool _NoIdentificationCatalogExists = false;
        private CLS_BookDataset _dsClientes;
        private CLS_BookDataset _dsProductos;
        private CLS_BookDataset _dsProveedores;
        private CLS_BookDataset _dsEmpleados;
        private CLS_BookDataset _dsNoIdentidicacion;
        private CLS_BookDataset _dsBienesTransp;
        /// <summary>
        /// Starts at 1000 and is lowered by StartImport(solicitud, pathXmls) to the number of files
        /// still to be grouped when that number is smaller.
        /// </summary>
        private long _SizeFileBytes = 1000;
        /// <summary>
        /// Size threshold for one batch of files: 10485760 bytes, which is 10 × 1024 × 1024.
        /// </summary>
        private long _SizeGroupFileBytes = 10485760;
        private int _NumberOfRegisters;
        private CLS_UtilImport _NewImport;
        private CLS_FieldsImport_BAL _FieldsImportBal;
        /// <summary>
        /// Mapping list loaded in the constructor: each entry's BookOrigen names a table in the
        /// import DataSet, and BookDestino and BookDestinoInterno name where it goes. ImportData
        /// walks it in list order, the bulk-copy loops look tables up in it, and ImportData throws
        /// when it is null.
        /// </summary>
        private List<CLS_FieldsImport_Info> _Fields;
        /// <summary>
        /// When it has rows and a transactional import is requested, ImportarDataSet bulk-copies it
        /// into a temporary table so that matching existing UUIDs are deleted before the new rows
        /// are written.
        /// </summary>
        private DataTable fakeEncabezado = new DataTable();
        private double fakeTotal;
        private double Subtotal;
        private double fakeIVA;
        private CLS_Book BookBAL;
        private bool _FinTotalesCorrectos = false;
        private List<string> sMessageProduct = new List<string>();
        private List<string> sMessageSupplier = new List<string>();
        private List<string> sMessageClient = new List<string>();
        private List<string> sMessageNoIdentification = new List<string>();
        /// <summary>
        /// Text that, when it appears in ImportWeb's error message, stops the final status update
        /// and the message log entry for that session.
        /// </summary>
        private string EXISTINUUID = StringLookup.wk(996495885);
        private string _connectionStringApp = string.Empty;
        /// <summary>
        /// Evaluated once per instance, when the object is created, from the global license serial.
        /// </summary>
        private bool _licenseSerialMatch = GLOBAL.CONFIG.LicenseSerial.Contains(StringLookup.wk(996496283));
        /// <summary>
        /// A blank or whitespace argument falls back to the system connection string. The
        /// connection string is resolved first because every data object below receives it. The
        /// configuration and the _Fields mapping are loaded here, so a failure in either surfaces
        /// when the object is constructed, not during an import.
        /// </summary>
        public CLS_ImportarCFDISATv2(string ConnectionString = "")
        {
            _ConnectionString = string.IsNullOrWhiteSpace(ConnectionString) ? GLOBAL.CONFIG.SystemConnectionString : ConnectionString;
            _tableMaestra = new CLS_MAESTRA { ConnectionString = _ConnectionString };
            _gMaestraSATDAL = new CLS_gMaestraSAT_DAL { ConnectionString = _ConnectionString };
            _configBAL = new CLS_GeneralConfig_BAL { ConnectionString = _ConnectionString };
            _configInfo = _configBAL.GetGeneralConfigInfo();
            _FieldsImportBal = new CLS_FieldsImport_BAL() { ConnectionString = _ConnectionString };
            _Fields = _FieldsImportBal.GetFieldsByProduct(StringLookup.wk(996486973));
            BookBAL = new CLS_Book { ConnectionString = _ConnectionString };
            companiaBAL = new CLS_CompaniaBAL();
            companiaInfo = companiaBAL.GetCompaniaInfo();
        }
        /// <summary>
        /// Shared progress object: StartImport(solicitud, pathXmls) sets Title and Total, and
        /// ImportarDataSet sets Title again when the database write starts.
        /// </summary>
        public CLS_ImportMessage Message
        {
            set
            {
                _Message = value;
            }
            get
            {
                return _Message;
            }
        }

        /// <summary>
        /// When true, every run of the list-based StartImport starts a new summary table and merges
        /// each batch's result rows into it. Read the result with GetResumenImport.
        /// </summary>
        public bool ActiveResume { get; set; } = false;
        /// <summary>
        /// Created only by ValidateResumeActive, so it stays null until a run starts with
        /// ActiveResume set.
        /// </summary>
        private DataTable dtResumen { get; set; }

        /// <summary>
        /// When true, ImportData leaves the fuel-statement table's IDs unchanged, even when the
        /// configuration enables that statement.
        /// </summary>
        public bool IsNullEstadoDeCuentaCombustible { set; get; } = false;

        public string PathXMLs { set; get; }

        public DataTable dtImported { set; get; }

        public int ProgressImport { get; set; } = 0;

        public string MssgByXML { get; set; }
        public string MssgGeneral { get; set; }

        /// <summary>
        /// Overwritten by the list-based StartImport with whatever request it receives. The
        /// parameterless StartImport reads it together with PathXMLs.
        /// </summary>
        public CLS_SolicitudInfo WSSolicitudInfo { set; get; }

        /// <summary>
        /// Returns null unless ActiveResume was true when a StartImport run began. Otherwise it
        /// holds the rows merged from every batch of the latest run.
        /// </summary>
        public DataTable GetResumenImport()
        {
            return dtResumen;
        }

        /// <summary>
        /// Convenience overload: WSSolicitudInfo and PathXMLs must both be set first, otherwise the
        /// folder overload returns its error-prefixed message.
        /// </summary>
        public string StartImport()
        {
            return StartImport(WSSolicitudInfo, PathXMLs);
        }
        /// <summary>
        /// Polls the session's downloaded CFDIs of one type and imports them in batches until the
        /// session's status says to stop. tipo 0 selects Emitted and any other value selects
        /// Received. Errors are not rethrown: they become the message written back to the session
        /// in the finally block.
        /// </summary>
        public void ImportWeb(int SesionId, int tipo)
        {
            CLS_SATProcess.CFDIType CFDIType = tipo == 0 ? CLS_SATProcess.CFDIType.Emitted : CLS_SATProcess.CFDIType.Received;

            string _MessageImport = string.Empty;
            var satProcessDAL = new CLS_SATProcess_DAL { ConnectionString = _ConnectionString };
            try
            {
                CLS_gMaestraSAT_BAL mFacturaEmitidaBAL = new CLS_gMaestraSAT_BAL();
                var mFacturaEmitidaDAL = new CLS_gMaestraSAT_DAL { ConnectionString = _ConnectionString };
                var Config = _configBAL.GetGeneralConfigInfo();
                // If the configured folder equals a marker value, it is placed under the current
                // directory. Otherwise it is used as given. In both cases the session ID is
                // appended as a subfolder, joined with the same separator string.
                var Path1 = Config.FolderFacturasEmitidas == StringLookup.wk(996496258) ? System.Environment.CurrentDirectory + StringLookup.wk(996496219) + Config.FolderFacturasEmitidas + StringLookup.wk(996496219) + SesionId + StringLookup.wk(996496219) :
                Config.FolderFacturasEmitidas + StringLookup.wk(996496219) + SesionId + StringLookup.wk(996496219);
                var Path2 = Config.FolderFacturasRecibidas == StringLookup.wk(996496211) ? System.Environment.CurrentDirectory + StringLookup.wk(996496219) + Config.FolderFacturasRecibidas + StringLookup.wk(996496219) + SesionId + StringLookup.wk(996496219) :
                Config.FolderFacturasRecibidas + StringLookup.wk(996496219) + SesionId + StringLookup.wk(996496219);

                DirectoryInfo directory = new DirectoryInfo(Path1);
                DirectoryInfo directory2 = new DirectoryInfo(Path2);

                // Only the folder for the chosen CFDI type is used. The other DirectoryInfo is
                // built but never read.
                DirectoryInfo directoryCFD = CFDIType == CLS_SATProcess.CFDIType.Emitted ? directory : directory2;
                // Reads the first status row. An empty status table makes this index throw, and
                // that lands in the catch, so the failure is recorded as the session message.
                var Status = satProcessDAL.CargarStatusProcesos(SesionId);
                var acabo = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498445)]);
                var cancelOrCtrs = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498486)]);

                // The import request is rebuilt from the session's status flags, so the options
                // chosen for the session decide which catalogs this import touches.
                CLS_SolicitudInfo Solicitud = new CLS_SolicitudInfo()
                {
                    IdSolicitud = SesionId.ToString(),
                    ImportClients = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498584)]),
                    ImportProducts = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498521)]),
                    ImportSuppliers = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498564)]),
                    ImportSuplierProduct = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498500)]),
                    ImportEmployes = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498606)]),
                    ImportEmployesProduct = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498537)]),
                    KeepFiles = Convert.ToBoolean(Status.Rows[0][StringLookup.wk(996498465)])
                };
                string UUIDS = string.Empty;
                var UUIDSIN = new List<string[]>();
                // Starts at 1 so a first pass always happens. The loop runs for as long as the
                // cancel flag is false. Once that flag is true, it keeps going until the process
                // is marked finished and a fetch returns no rows.
                var cfdis = 1;
                var lstFiles = new List<string>();
                while (!cancelOrCtrs || (!acabo || cfdis > 0))
                {
                    // Each pass resets the UUID list, the file list and the cancellation list, so
                    // nothing is carried over from the previous batch.
                    UUIDS = string.Empty;
                    lstFiles = new List<string>();
                    UUIDSIN = new List<string[]>();
                    // Fetches at most 300 downloaded CFDIs for this session and type. A null
                    // result counts as zero rows.
                    var CFDIsLocal = satProcessDAL.GetDownloadedCFDIs(SesionId, (int)CFDIType, 300);
                    if (CFDIsLocal != null)
                    {
                        cfdis = CFDIsLocal.Rows.Count;
                    }
                    else
                    {
                        cfdis = 0;
                    }
                    if (CFDIsLocal != null && CFDIsLocal.Rows.Count > 0)
                    {
                        foreach (DataRow item in CFDIsLocal.Rows)
                        {
                            // Builds one delimited string of UUIDs for SetCFDIStatusByUUIDs. Each
                            // UUID is wrapped in the same delimiter on both sides, and every UUID
                            // after the first is preceded by a separator string.
                            UUIDS += UUIDS.Length > 0 ? StringLookup.wk(996486957) + item[StringLookup.wk(996438229)].ToString() + StringLookup.wk(996456288) : StringLookup.wk(996456288) + item[StringLookup.wk(996438229)].ToString() + StringLookup.wk(996456288);
                            // Each file path comes from a format string that combines the chosen
                            // folder's full name with the UUID.
                            lstFiles.Add((string.Format(StringLookup.wk(996498703), directoryCFD.FullName, item[StringLookup.wk(996438229)].ToString())));

                            // Rows whose flag column is true are also collected as pairs of UUID
                            // and a second value, with DBNull turned into an empty string. The
                            // pairs go to UpdatagMaestraCancelado.
                            if ((bool)item[StringLookup.wk(996498750)])
                            {
                                UUIDSIN.Add(new string[] { item[StringLookup.wk(996438229)].ToString(), item[StringLookup.wk(996498734)] == DBNull.Value ? string.Empty : item[StringLookup.wk(996498734)].ToString() });
                            }
                        }
                    }
                    if (lstFiles.Count > 0)
                    {
                        // The whole batch is imported as a single group. Any returned error text
                        // is thrown, which ends the loop, and the catch turns it into the session
                        // message.
                        var msg = StartImport(Solicitud, lstFiles);
                        if (!string.IsNullOrWhiteSpace(msg))
                            throw new Exception(msg);
                        if (UUIDS.Length > 0)
                        {
                            // Marks every UUID in the batch as imported, with an empty message.
                            satProcessDAL.SetCFDIStatusByUUIDs(SesionId, UUIDS, true, string.Empty);
                        }
                        else
                        {
                            satProcessDAL.SetCFDIStatusByUUIDs(SesionId, UUIDS, false, msg);
                        }
                    }
                    if (UUIDSIN.Count > 0)
                    {
                        // Updates the cancelled records for this session, using the configured
                        // date type.
                        satProcessDAL.UpdatagMaestraCancelado(SesionId, UUIDSIN, Config.TipoFecha);
                    }
                    if (CFDIType == CLS_SATProcess.CFDIType.Received)
                    {
                        // For received CFDIs, the session's cancelled comprobantes are fetched and
                        // saved on every pass, even when the batch was empty.
                        mFacturaEmitidaDAL.Save4(mFacturaEmitidaDAL.GetComprobanteCancelado(SesionId));
                    }
                    // The status is read again after each pass, and the loop condition uses these
                    // fresh flags.
                    var New = satProcessDAL.CargarStatusProcesos(SesionId);
                    acabo = Convert.ToBoolean(New.Rows[0][StringLookup.wk(996498445)]);
                    cancelOrCtrs = Convert.ToBoolean(New.Rows[0][StringLookup.wk(996498486)]);
                    // An empty batch waits 10 seconds before polling again. A non-empty batch
                    // polls again straight away.
                    if (cfdis == 0)
                        Thread.Sleep(10000);
                }
                return;
            }
            catch (Exception ex)
            {
                // The exception text is formatted and SQL-escaped before it is stored, because it
                // is later written to the database in the finally block.
                _MessageImport = Funciones.sqlEscape(string.Format(StringLookup.wk(996499013), ex.Message));
                return;
            }
            finally
            {
                // On success _MessageImport is empty, so the process status is updated with an
                // empty message. A non-empty message is also appended to the process log, unless
                // it contains the EXISTINUUID text, which suppresses both writes.
                if (!_MessageImport.Contains(this.EXISTINUUID))
                {
                    satProcessDAL.UpdateImportSATProcess(SesionId, (int)CFDIType, _MessageImport);
                    if (!string.IsNullOrEmpty(_MessageImport))
                    {
                        CLS_SATProcess_DAL.AddMssgToProcess(SesionId, _MessageImport);
                    }
                }

            }
        }
        /// <summary>
        /// Wraps the file list as one group, so all of these files go through a single
        /// ImportDataSetFromXMLsBySAT call.
        /// </summary>
        public string StartImport(CLS_SolicitudInfo solicitud, List<string> files)
        {
            var lstFiles = new List<List<string>>();
            lstFiles.Add(files);
            return StartImport(solicitud, lstFiles);
        }
        /// <summary>
        /// Splits the folder's matching files into size-bounded groups, then imports the groups one
        /// after another. Any exception, including the one for a null request or a blank path, is
        /// returned as a prefixed message and not thrown.
        /// </summary>
        public string StartImport(CLS_SolicitudInfo solicitud, string pathXmls)
        {
            try
            {
                if (solicitud == null || string.IsNullOrWhiteSpace(pathXmls))
                    throw new Exception(StringLookup.wk(996486948));
                System.IO.DirectoryInfo directory = new System.IO.DirectoryInfo(pathXmls);
                FileInfo[] xmls = directory.GetFiles(StringLookup.wk(996486406));
                var total = 0;
                var resultImports = new List<List<string>>();
                int count;
                var lstpaths = new List<string>();
                long SizeGroup;
                var TotalFiles = xmls.Length;
                count = 0; total = TotalFiles;
                resultImports = new List<List<string>>();
                lstpaths = new List<string>();
                Message.Title = StringLookup.wk(996485359);
                Message.Total = TotalFiles;
                int _restFiles = 0;
                SizeGroup = 0;
                foreach (var file in xmls)
                {


                    // A new group starts when the running size has already reached the threshold
                    // before the next file is added, so a group can exceed 10 MiB by its last
                    // file. Example: files of 6 MB, 5 MB and 1 MB give the groups [6 MB, 5 MB] and
                    // [1 MB], because 11 MB is at least 10 MiB when the third file arrives.
                    if (SizeGroup >= _SizeGroupFileBytes)
                    {
                        resultImports.Add(lstpaths);
                        lstpaths = new List<string>();
                        count = 0;
                        SizeGroup = 0;
                        // count has just been reset to 0, so this is simply the number of files
                        // not yet placed in a group.
                        _restFiles = total - count;
                        if (_restFiles < _SizeFileBytes)
                        {
                            _SizeFileBytes = _restFiles;
                        }
                    }
                    lstpaths.Add(file.FullName.Trim());
                    count += 1;
                    total -= 1;
                    SizeGroup += file.Length;
                    // The last group is added only when the remaining count reaches 0. With no
                    // matching files the loop never runs, no groups are imported, and the result
                    // is an empty string.
                    if (total == 0)
                        resultImports.Add(lstpaths);
                }
                return StartImport(solicitud, resultImports);
            }
            catch (Exception ex)
            {
                return StringLookup.wk(996485251) + ex.Message;
            }
        }
        /// <summary>
        /// Stores the request, resets the summary table, then processes the groups in order. Each
        /// group runs on a task that is waited on at once, so groups never overlap. An exception
        /// from one group is added to the returned text and the next group still runs. An empty
        /// return means every group succeeded.
        /// </summary>
        private string StartImport(CLS_SolicitudInfo solicitud, List<List<string>> lstFiles)
        {
            WSSolicitudInfo = solicitud;
            ValidateResumeActive();
            var strResult = string.Empty;
            foreach (var xmlList in lstFiles)
            {
                try
                {
                    var stopWatch = new Stopwatch();
                    stopWatch.Start();
                    System.Diagnostics.Trace.WriteLine(string.Format(StringLookup.wk(996485295), xmlList.Count));
                    var t = Task<DataTable>.Factory.StartNew(() => ImportDataSetFromXMLsBySAT(xmlList));
                    t.Wait();
                    Thread.Sleep(1);
                    stopWatch.Stop();
                    System.Diagnostics.Trace.WriteLine(string.Format(StringLookup.wk(996485199), stopWatch.Elapsed, xmlList.Count));
                    // Merging needs the table that ValidateResumeActive created at the start of
                    // this call. Empty or null results are skipped.
                    if (ActiveResume && t.Result != null && t.Result.Rows.Count > 0)
                        dtResumen.Merge(t.Result);
                    GC.Collect();
                }
                catch (Exception ex)
                {
                    strResult += ex.Message;
                    Console.WriteLine(ex.Message);
                }
            }
            return strResult;
        }
        /// <summary>
        /// Replaces local, one-based IDs with real ones. For each mapped table with rows,
        /// GetFolioOnly returns the next folio, which is decremented and added to every local ID.
        /// Example: next folio 501 and local IDs 1, 2, 3 give 501, 502, 503. Parent-reference
        /// columns get the parent table's base added the same way. So a parent must come before its
        /// children in _Fields, or its base is still 0 and the references keep their local values.
        /// </summary>
        private void ImportData(DataSet _dsImport, ref SqlConnection ObjConnection, ref SqlTransaction objTran)
        {
            if (_Fields == null)
                throw new Exception(StringLookup.wk(996485145));
            var booCode = string.Empty;
            int newFolio = 0,
            _NewFolioInv = 0,
            _newIDBenef = 0,
            _NewIDInvEnc = 0,
            _NewIDProv = 0,
            _NewIDAdicional = 0,
            _NewIDComplemento = 0,
            _NewIDDetalle = 0,
            _NewIDRec = 0,
            _NewIDCFDREL = 0,
            _NewIDDocsTimbrados = 0,
            _NewIDDocsTimbradosDet = 0,
            _NewIDCFDTimpuesto = 0,
            _NewIDFactGasol = 0,
            _NewIDCompra = 0,
            _NewIDEFactura = 0,
            _NewIDFactDet = 0,
            _NewIDPago = 0,
            _newIDCuenta = 0,
            _NewIDPagoDet = 0,
            _NewIDPagoImpuesto = 0;
            DataTable _dtBook;

            foreach (var item in _Fields)
            {
                _dtBook = _dsImport.Tables[item.BookOrigen];
                // Missing or empty tables are skipped, which leaves their base variable at 0 for
                // any child table processed after them.
                if (_dtBook == null || _dtBook.Rows.Count <= 0) { continue; }
                booCode = item.BookOrigen;
                if (booCode == StringLookup.wk(996429063))
                {
                    newFolio = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    newFolio--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996429063)].Rows)
                    {
                        // newFolio is the header base. Many later branches add it to their
                        // reference columns, so the header table has to be processed first.
                        row[StringLookup.wk(996442011)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996414701))
                {
                    _NewFolioInv = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewFolioInv--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996414701)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewFolioInv + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        // The reference column here links each row to its header, so the header
                        // base is added and not this table's own base.
                        row[StringLookup.wk(996485770)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996485770)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485583))
                {
                    _gMaestraSATDAL.GetNextId(new CLS_MAESTRA().GetDetailTableName(item.BookDestino), ref ObjConnection, ref objTran);
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485583)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewFolioInv + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485625))
                {
                    _NewIDAdicional = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDAdicional--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485625)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDAdicional + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996459644))
                {
                    _NewIDFactGasol = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDFactGasol--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996459644)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDFactGasol + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996419366)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996419366)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996459619))
                {
                    _NewIDCompra = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDCompra--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996459619)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDCompra + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996419366)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996419366)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996498897))
                {
                    _NewIDInvEnc = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDInvEnc--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996498897)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDInvEnc + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996498933))
                {
                    _newIDBenef = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _newIDBenef--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996498933)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _newIDBenef + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = _NewIDInvEnc + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996498829))
                {
                    _NewIDProv = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDProv--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996498829)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDProv + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = _NewIDInvEnc + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996498860))
                {
                    _NewIDDocsTimbrados = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDDocsTimbrados--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996498860)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDDocsTimbrados + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        // The parent base is the one from the table renumbered just before, when
                        // that produced a positive base. Otherwise the other parent's base is
                        // used.
                        row[StringLookup.wk(996485817)] = (_NewIDProv > 0 ? _NewIDProv : _NewIDInvEnc) + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996498764))
                {
                    _NewIDComplemento = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDComplemento--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996498764)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDComplemento + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = (_NewIDProv > 0 ? _NewIDProv : _NewIDInvEnc) + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485602))
                {
                    _NewIDComplemento = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDComplemento--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485602)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDComplemento + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996414716))
                {
                    _NewIDFactDet = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDFactDet--;
                    foreach (DataRow row1 in _dsImport.Tables[StringLookup.wk(996414716)].Rows)
                    {
                        row1[StringLookup.wk(996442011)] = _NewIDFactDet + Convert.ToInt32(row1[StringLookup.wk(996442011)].ToString());
                        row1[StringLookup.wk(996485799)] = _NewFolioInv + Convert.ToInt32(row1[StringLookup.wk(996485799)].ToString());
                        row1[StringLookup.wk(996485715)] = newFolio + Convert.ToInt32(row1[StringLookup.wk(996485715)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996426014))
                {
                    _NewIDPago = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDPago--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996426014)].Rows)
                    {
                        // A DBNull local ID counts as 0, so that row gets the decremented base
                        // itself. Example: next folio 501 gives 500.
                        row[StringLookup.wk(996442011)] = _NewIDPago + (row[StringLookup.wk(996442011)] != DBNull.Value ? Convert.ToInt32(row[StringLookup.wk(996442011)].ToString()) : 0);
                    }
                }
                else if (booCode == StringLookup.wk(996485507))
                {
                    _NewIDRec = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDRec--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485507)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDRec + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485548))
                {
                    _NewIDCFDREL = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDCFDREL--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485548)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDCFDREL + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = _NewIDRec + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485452))
                {
                    _NewIDDocsTimbradosDet = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDDocsTimbradosDet--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485452)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDDocsTimbradosDet + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485817)] = _NewIDCFDREL + Convert.ToInt32(row[StringLookup.wk(996485817)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485479))
                {
                    _NewIDDetalle = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDDetalle--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485479)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDDetalle + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485390))
                {
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485390)].Rows)
                    {
                        // No folio is requested here. IDs are formed from the detail base plus a
                        // different column, so the detail table must be processed earlier for
                        // these values to line up.
                        row[StringLookup.wk(996442011)] = _NewIDDetalle + Convert.ToInt32(row[StringLookup.wk(996485697)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996418961))
                {
                    // This table is renumbered only when the configuration enables the fuel
                    // statement and IsNullEstadoDeCuentaCombustible is false. Otherwise continue
                    // leaves its local IDs unchanged.
                    if (!_configInfo.EstadoDeCuentaCombustible || IsNullEstadoDeCuentaCombustible) { continue; }
                    _newIDCuenta = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _newIDCuenta--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996418961)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _newIDCuenta + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485429))
                {
                    _NewIDCFDTimpuesto = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDCFDTimpuesto--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485429)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDCFDTimpuesto + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996485747)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996485747)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485855))
                {
                    _NewIDEFactura = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDEFactura--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485855)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDEFactura + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996415549)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996415549)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485832))
                {
                    // This base is not decremented, so local ID 1 maps to the returned folio plus
                    // one.
                    int _CFDIDestinoEFactura_ID = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485832)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _CFDIDestinoEFactura_ID + Convert.ToInt32(row[StringLookup.wk(996442011)].ToString());
                        row[StringLookup.wk(996416202)] = _NewIDEFactura + Convert.ToInt32(row[StringLookup.wk(996416202)].ToString());
                        row[StringLookup.wk(996415549)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996415549)].ToString());

                    }
                }
                else if (booCode == StringLookup.wk(996485870))
                {
                    _NewIDPagoDet = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDPagoDet--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485870)].Rows)
                    {
                        // The sum is computed as a 64-bit value here, unlike the 32-bit
                        // conversions in the other branches.
                        row[StringLookup.wk(996442011)] = _NewIDPagoDet + Convert.ToInt64(row[StringLookup.wk(996442011)].ToString());
                        // A blank reference stays blank. Only non-blank references get the header
                        // base added.
                        if (!string.IsNullOrWhiteSpace(row[StringLookup.wk(996485770)].ToString()))
                            row[StringLookup.wk(996485770)] = newFolio + Convert.ToInt32(row[StringLookup.wk(996485770)].ToString());
                    }
                }
                else if (booCode == StringLookup.wk(996485790))
                {
                    _NewIDPagoImpuesto = _gMaestraSATDAL.GetFolioOnly(item.BookDestino, ref ObjConnection, ref objTran);
                    _NewIDPagoImpuesto--;
                    foreach (DataRow row in _dsImport.Tables[StringLookup.wk(996485790)].Rows)
                    {
                        row[StringLookup.wk(996442011)] = _NewIDPagoImpuesto + Convert.ToInt64(row[StringLookup.wk(996442011)].ToString());
                    }
                }
            }
        }
        /// <summary>
        /// For each mapped table in the DataSet, adds two columns: an integer holding the
        /// destination book's Id, and a DateTime stamp. Both columns are removed first when
        /// present, so calling this again does not fail on duplicate column names. DateTime.Now is
        /// read once per table, so every row of that table gets the same stamp.
        /// </summary>
        private void SetColumnsBooksOrigen(DataSet _dsImport)
        {
            try
            {
                foreach (var item in _Fields)
                {
                    DataTable _dtBook = _dsImport.Tables[item.BookOrigen];
                    if (_dtBook != null)
                    {
                        if (_dtBook.Columns.Contains(StringLookup.wk(996471803))) { _dtBook.Columns.Remove(StringLookup.wk(996471803)); }
                        if (_dtBook.Columns.Contains(StringLookup.wk(996471788))) { _dtBook.Columns.Remove(StringLookup.wk(996471788)); }
                        _dtBook.Columns.Add(new DataColumn { ColumnName = StringLookup.wk(996471803), DataType = typeof(int), DefaultValue = BookBAL.GetBook(item.BookDestino)?.Id });
                        _dtBook.Columns.Add(new DataColumn { ColumnName = StringLookup.wk(996471788), DataType = typeof(DateTime), DefaultValue = DateTime.Now });
                    }
                }
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }
        /// <summary>
        /// Writes one prepared DataSet in a single ReadCommitted transaction. A fixed suffix is
        /// added to the connection string. Steps: optionally delete existing UUIDs through a
        /// temporary table, renumber IDs with ImportData, bulk-copy each mapped table, and advance
        /// that book's folio by the row count. Any failure rolls everything back and rethrows. The
        /// finally block always closes and disposes the connection.
        /// </summary>
        private void ImportarDataSet(DataSet _dsImport, bool _IsTransImported, string _ConnectionString)
        {
            SqlConnection objConnection = null;
            objConnection = new SqlConnection(_ConnectionString + StringLookup.wk(996485730));
            SqlTransaction objTran = null;
            try
            {

                objConnection.Open();
                objTran = objConnection.BeginTransaction(System.Data.IsolationLevel.ReadCommitted);
                Message.Title = StringLookup.wk(996485646);
                if (_IsTransImported)
                {
                    if (fakeEncabezado != null && fakeEncabezado.Rows.Count > 0)
                    {
                        // The temporary UUID table must exist before BulkCopyFake writes into it.
                        // It is dropped right after the delete, and all three steps run inside the
                        // same transaction.
                        _gMaestraSATBAL.CreateTableUUIDS_TMP(ref objTran);
                        BulkCopyFake(fakeEncabezado, objConnection, objTran);
                        _gMaestraSATBAL.ExecDeleteUUIDs(ref objTran);
                        _gMaestraSATBAL.DROPTableUUIDS_TMP(ref objTran);
                    }
                }
                // Must run before the bulk copies, because it rewrites the ID and reference
                // columns that are written.
                ImportData(_dsImport, ref objConnection, ref objTran);

                foreach (DataTable dt in _dsImport.Tables)
                {
                    // One table name is always left out of the bulk copy.
                    if (dt.TableName == StringLookup.wk(996486928))
                        continue;
                    // A bulk copy object is created for every table. Empty tables and tables with
                    // no _Fields entry write nothing, and continue inside the using block still
                    // disposes it.
                    using (var sqlBulkCopy = new SqlBulkCopy(objConnection, SqlBulkCopyOptions.Default, objTran))
                    {
                        if (dt.Rows.Count > 0)
                        {
                            var item = _Fields.Find(x => x.BookOrigen == dt.TableName);
                            if (item == null) { continue; }

                            sqlBulkCopy.DestinationTableName = item.BookDestinoInterno;
                            // Columns are mapped by the same name on both sides. When Detalle is
                            // null no mappings are added, and SqlBulkCopy then matches columns by
                            // position.
                            item.Detalle?.ForEach(field => sqlBulkCopy.ColumnMappings.Add(field.CampoDestino, field.CampoDestino));
                            // A timeout of 9999 seconds.
                            sqlBulkCopy.BulkCopyTimeout = 9999;
                            sqlBulkCopy.WriteToServer(dt);
                            // Books whose origin name contains a given string do not advance their
                            // folio. All others advance it by the number of rows written.
                            if (!item.BookOrigen.Contains(StringLookup.wk(996495573)))
                            {
                                _gMaestraSATDAL.GetFolio(item.BookDestino, dt.Rows.Count, ref objConnection, ref objTran);
                            }
                        }
                    }
                }
                objTran.Commit();
            }
            catch (System.Exception ex)
            {
                if (objTran != null)
                {
                    objTran.Rollback();
                }
                throw ex;
            }
            finally
            {
                if (objConnection != null)
                {
                    objConnection.Close();
                    objConnection.Dispose();
                }
                if (objTran != null)
                {
                    objTran.Dispose();
                }
            }
        }

        /// <summary>
        /// Bulk-copies every mapped, non-empty table on the caller's connection and transaction. It
        /// neither commits nor renumbers IDs, and it has no excluded table name. Each folio is
        /// advanced by the row count plus one.
        /// </summary>
        private void AddImportedRecords(DataSet _dsImport, ref SqlConnection ObjConnection, ref SqlTransaction objTran)
        {
            try
            {
                foreach (DataTable dt in _dsImport.Tables)
                {
                    using (var sqlBulkCopy = new SqlBulkCopy(ObjConnection, SqlBulkCopyOptions.Default, objTran))
                    {
                        if (dt.Rows.Count > 0)
                        {
                            var item = _Fields.Find(x => x.BookOrigen == dt.TableName);
                            if (item == null) { continue; }
                            sqlBulkCopy.DestinationTableName = item.BookDestinoInterno;
                            
                            item.Detalle?.ForEach(field => sqlBulkCopy.ColumnMappings.Add(field.CampoDestino, field.CampoDestino));                          
                            sqlBulkCopy.BulkCopyTimeout = 9999;
                            
                            sqlBulkCopy.WriteToServer(dt);
                            if (!item.BookOrigen.Contains(StringLookup.wk(996495573)))
                            {
                                _gMaestraSATDAL.GetFolio(item.BookDestino, dt.Rows.Count + 1, ref ObjConnection, ref objTran);
                            }

                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Writes every column of the table to one fixed destination table, inside the caller's
        /// transaction. ImportarDataSet creates that table before calling and drops it afterwards.
        /// </summary>
        private void BulkCopyFake(DataTable dt, SqlConnection Connection, SqlTransaction objTran)
        {
            try
            {
                using (SqlBulkCopy sqlBulkCopy = new SqlBulkCopy(Connection, SqlBulkCopyOptions.Default, objTran))
                {
                    sqlBulkCopy.DestinationTableName = StringLookup.wk(996485685);
                    sqlBulkCopy.BulkCopyTimeout = 9999;
                    sqlBulkCopy.WriteToServer(dt);
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// The control table lists the extra books. For each book whose table has rows, a separate
        /// connection is opened: custom fields are added to the destination, distinct rows are
        /// inserted, then a follow-up query runs. Each book's error is appended to the result and
        /// the loop continues. An empty result means every book succeeded. The DataSet passed in is
        /// disposed here.
        /// </summary>
        public string ImportBooksAdicionales(DataSet _dsAditionals, string ConnectionString)
        {
            string _strError = string.Empty;
            try
            {

                if (_dsAditionals != null && _dsAditionals.Tables != null && _dsAditionals.Tables.Count > 0 && _dsAditionals.Tables[StringLookup.wk(996486111)] != null)
                {
                    foreach (DataRow row in _dsAditionals.Tables[StringLookup.wk(996486111)].Rows)
                    {
                        if (_dsAditionals.Tables[row[StringLookup.wk(996461492)].ToString()].Rows?.Count > 0)
                        {
                            SqlConnection ObjConnection = new SqlConnection(ConnectionString);

                            try
                            {
                                ObjConnection.Open();
                                // Must run before the insert, because it runs the statement that
                                // adds the template's field definitions to the destination table.
                                // It also records in the control row which fields were imported.
                                MapeaCamposPersonalizados(row[StringLookup.wk(996461492)].ToString(), row[StringLookup.wk(996486084)].ToString(), ref _dsAditionals, ref ObjConnection);
                                // An empty string from InsertTable means success. Any other text
                                // is thrown and recorded as this book's error.
                                string strResult = CLS_SATProcess_DAL.InsertTable(GetDatagridBook(row[StringLookup.wk(996461492)].ToString(), ref _dsAditionals), row[StringLookup.wk(996486084)].ToString(), ref ObjConnection);
                                if (String.IsNullOrEmpty(strResult))
                                {
                                    // Builds the follow-up query from the user's initials and
                                    // values from the control row, each one SQL-escaped. A
                                    // non-empty first cell in its result counts as an error
                                    // message.
                                    DataTable dtLanding = SqlHelper.ExecuteDatatable(String.Format(StringLookup.wk(996486132),
                                    StringLookup.wk(996486070), Funciones.sqlEscape(GLOBAL.gUsuario.Iniciales ?? string.Empty), Funciones.sqlEscape(row[StringLookup.wk(996486084)].ToString()), Funciones.sqlEscape(row[StringLookup.wk(996461492)].ToString()), Funciones.sqlEscape(row[StringLookup.wk(996485978)].ToString()), Funciones.sqlEscape(row[StringLookup.wk(996485965)].ToString()), Funciones.sqlEscape(row[StringLookup.wk(996495919)].ToString())), ObjConnection);

                                    if (dtLanding != null && dtLanding.Rows.Count > 0 && dtLanding.Rows[0][0] != DBNull.Value && !String.IsNullOrEmpty(dtLanding.Rows[0][0].ToString()))
                                        throw new Exception(dtLanding.Rows[0][0].ToString());
                                }
                                else
                                {
                                    throw new Exception(strResult);
                                }
                            }
                            catch (Exception ex)
                            {
                                // Each failure is added to the combined error text through the
                                // same format string, so one book's error does not stop the
                                // others.
                                _strError += string.Format(StringLookup.wk(996486013), ex.Message);
                            }
                            finally
                            {
                                ObjConnection.Close();
                                ObjConnection.Dispose();
                            }
                        }
                    }

                    // Disposes the caller's DataSet once every book has been handled. This happens
                    // only on this path, not when the control table is missing.
                    _dsAditionals.Dispose();
                }

                return _strError;
            }
            catch (Exception ex)
            {
                _strError += string.Format(StringLookup.wk(996486013), ex.Message);
            }

            return _strError;
        }

        /// <summary>
        /// For each column of the book's table that matches a template field, builds a definition
        /// by field type. Three text-like types include their length, with lengths over 4000
        /// replaced by a fixed token. Three other types each have their own format. A matched field
        /// of any other type is recorded as imported but gets no definition. Then one statement
        /// runs on TableName, even when no definitions were built.
        /// </summary>
        private void MapeaCamposPersonalizados(string Book, string TableName, ref DataSet _dsImport, ref SqlConnection Connection)
        {
            CLS_Template_Fields AdditionalField;
            string _strFieldType;
            List<string> lstFields = new List<string>();
            var _ImportedFields = new List<string>();
            var _Books = new CLS_Book().GetBook(Book);
            // A null template ends the method, so neither the table statement nor the control-row
            // update happens.
            var Tplate = new CLS_Template(_Books.TemplateId);

            if (Tplate == null)
                return;
            foreach (DataColumn _column in fnlDataColumn(Book, ref _dsImport))
            {
                if (Tplate.Fields.Contains(_column.ColumnName))
                {
                    // The template field is looked up by column name, with 'E' passed as the
                    // second argument.
                    AdditionalField = Tplate.Fields.GetField(_column.ColumnName, 'E');
                    if (AdditionalField != null)
                    {
                        _ImportedFields.Add(AdditionalField.FieldName);
                        _strFieldType = AdditionalField.FieldType.ToUpper();
                        if (_strFieldType == StringLookup.wk(996425958) || _strFieldType == StringLookup.wk(996438385) || _strFieldType == StringLookup.wk(996425882))
                        {
                            lstFields.Add(string.Format(StringLookup.wk(996486002), AdditionalField.FieldName, AdditionalField.Length > 4000 ? StringLookup.wk(996485914) : AdditionalField.Length.ToString()));
                        }
                        else if (_strFieldType == StringLookup.wk(996426920))
                        {
                            lstFields.Add(string.Format(StringLookup.wk(996485904), AdditionalField.FieldName));
                        }
                        else if (_strFieldType == StringLookup.wk(996438298))
                        {
                            lstFields.Add(string.Format(StringLookup.wk(996485888), AdditionalField.FieldName));
                        }
                        else if (_strFieldType == StringLookup.wk(996438373))
                        {
                            lstFields.Add(string.Format(StringLookup.wk(996485933), AdditionalField.FieldName));
                        }
                    }
                }
            }

            SqlHelper.ExecuteNonQuery(string.Format(StringLookup.wk(996488415), TableName, string.Join(StringLookup.wk(996420163), lstFields)), Connection);
            // Rows.Find needs a primary key on the control table, and it is called for each of
            // these three steps. The joined field names are written to this book's control row,
            // where ImportBooksAdicionales later reads them.
            _dsImport.Tables[StringLookup.wk(996486111)].Rows.Find(Book).BeginEdit();
            _dsImport.Tables[StringLookup.wk(996486111)].Rows.Find(Book)[StringLookup.wk(996485978)] = string.Join(StringLookup.wk(996420163), _ImportedFields);
            _dsImport.Tables[StringLookup.wk(996486111)].Rows.Find(Book).EndEdit();
        }

        /// <summary>
        /// Each listed book code is reduced to one row per distinct combination of its key columns.
        /// Two books use one key, the rest use pairs. Any other code returns null, and that null is
        /// passed to InsertTable.
        /// </summary>
        private DataTable GetDatagridBook(string BookCode, ref DataSet _dsImport)
        {
            DataTable DtBook = _dsImport.Tables[BookCode];
            if (BookCode == StringLookup.wk(996498952))
                return DaDistinctBook(ref DtBook, new string[] { StringLookup.wk(996434692) });
            else if (BookCode == StringLookup.wk(996412828))
                return DaDistinctBook(ref DtBook, new string[] { StringLookup.wk(996434692) });
            else if (BookCode == StringLookup.wk(996498990))
                return DaDistinctBook(ref DtBook, new string[] { StringLookup.wk(996471400) });
            else if (BookCode == StringLookup.wk(996499422))
                return DaDistinctBook(ref DtBook, new string[] { StringLookup.wk(996425920) });
            else if (BookCode == StringLookup.wk(996423171))
                return DaDistinctBook(ref DtBook, new string[] { StringLookup.wk(996425920), StringLookup.wk(996447101) });
            else if (BookCode == StringLookup.wk(996499407))
                return DaDistinctBook(ref DtBook, new string[] { StringLookup.wk(996425920), StringLookup.wk(996488441) });
            else
                return null;
        }

        /// <summary>
        /// Finds the distinct key combinations with DefaultView.ToTable(true, keys), then copies
        /// the first row that Select returns for each combination. Example: key values A, A, B give
        /// two rows. The result has the same column names and types but no constraints. Because
        /// DtBook is passed by ref, the caller's variable also ends up pointing to the new table.
        /// </summary>
        private DataTable DaDistinctBook(ref DataTable DtBook, string[] strCodes)
        {
            int i = 0;
            var Dt = DtBook.DefaultView.ToTable(true, strCodes);
            DataTable newDt = new DataTable();
            //clone the columns
            foreach (DataColumn col in DtBook.Columns)
            {
                newDt.Columns.Add(new DataColumn(col.ColumnName, col.DataType));
            }
            foreach (DataRow _row in Dt.Rows)
            {
                var _conditional = new List<string>();
                for (i = 0; i < strCodes.Length; i++)
                {
                    // One condition is built per key column from its value in this combination,
                    // and the conditions are joined into a single Select filter.
                    _conditional.Add(string.Format(StringLookup.wk(996488420), strCodes[i], _row[i].ToString()));
                }
                newDt.ImportRow(DtBook.Select(string.Join(StringLookup.wk(996488340), _conditional))[0]);
            }
            DtBook = newDt;
            return DtBook;
        }

        /// <summary>
        /// Returns the columns of the book's own table for the six codes handled by
        /// GetDatagridBook, and null for any other code. A null here makes the foreach in
        /// MapeaCamposPersonalizados throw, and that error is recorded for the book.
        /// </summary>
        private DataColumnCollection fnlDataColumn(string BookCode, ref DataSet _dsImport)
        {
            if (BookCode == StringLookup.wk(996498952))
                return _dsImport.Tables[StringLookup.wk(996498952)].Columns;
            else if (BookCode == StringLookup.wk(996412828))
                return _dsImport.Tables[StringLookup.wk(996412828)].Columns;
            else if (BookCode == StringLookup.wk(996498990))
                return _dsImport.Tables[StringLookup.wk(996498990)].Columns;
            else if (BookCode == StringLookup.wk(996499422))
                return _dsImport.Tables[StringLookup.wk(996499422)].Columns;
            else if (BookCode == StringLookup.wk(996423171))
                return _dsImport.Tables[StringLookup.wk(996423171)].Columns;
            else if (BookCode == StringLookup.wk(996499407))
                return _dsImport.Tables[StringLookup.wk(996499407)].Columns;
            else
                return null;
        }

        /// <summary>
        /// When ActiveResume is true, replaces the summary with a new empty table, so each run
        /// returns only its own batches. When it is false, dtResumen is left as it was.
        /// </summary>
        private void ValidateResumeActive()
        {
            if (ActiveResume)
            {
                dtResumen = new DataTable();
            }
        }
    }
}

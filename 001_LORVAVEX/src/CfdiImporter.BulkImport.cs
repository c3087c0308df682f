/*
 * Imports downloaded CFDI XML files for one SAT process in batches, turning each file into rows of
 * the data-layer object's in-memory book tables and inserting them once per batch. Setup resolves
 * folders, table schemas and book ids. A polling loop then asks the data layer for the next batch
 * of records, parses each file by version, splits payments and receipts into extra rows, and logs
 * every file. After each batch it records per-UUID status, runs the catalog import and the
 * cancellation updates, and re-reads the process flags to decide whether to keep polling. Past a
 * file limit it starts a fresh background import and ends itself through a marker exception.
 */
#region

using LORVAVEX.PROCNASA.BackgroundTask;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using System.Threading;
using BI = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using BI33 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;
using BookBAL = LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book;
using BookDataSet = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset;
using BookDataSetList = System.Collections.Generic.List<LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset>;
using BookInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo;
using CFDIType = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.CFDIType;
using CompanyBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL;
using CompanyInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo;
using CompanyList = System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_CompConInfo>;
using CompanyListBAL = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_ComConBAL;
using ComprobanteInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gComprobanteInfo;
using DAL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL;
using DBTools = LORVAVEX.PROCNASA.Funciones;
using FuelStatementInfo = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_EstadoDeCuentaCombustibleInfo;
using Global = LORVAVEX.PROCNASA.GLOBAL;
using gMasterInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_gMaestraInfo;
using gMasterSATBAL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL;
using gMasterSATDAL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.CLS_gMaestraSAT_DAL;
using GroupingBAL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_AgrupacionesSAT_BAL;
using GroupingList = System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo>;
using ZalrevikIoXmlBAL = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer.CLS_IoXMLBAL;
using IoXmlBAL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_IoXML_BAL;
using LogInfo = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_BitacoraInfo;
using MealVoucherInfo = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_ValesDeDespensa_Info;
using NumOrdenInfo = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_AddendaNumOrden_Info;
using PaymentList = System.Collections.Generic.List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos.CLS_PagoSATInfo>;
using ReceiptBAL = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL;
using SATBooks = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess.CLS_SATProcess_DAL.SATBooks;
using SatProcess = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess;
using SatProcessInfo = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess.CLS_SATProcess_Info;
using UtilImport = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_UtilImport;

#endregion

internal sealed partial class CfdiImporter
{
    /// <summary>
    /// The outer exception is not rethrown. Any failure outside the per-file handling ends the run
    /// and is reported through errorMessage in the finally block. That block also runs on a normal
    /// exit, so the process status is updated either way, except when the hand-off marker was
    /// thrown.
    /// </summary>
    private void ImportCfdis(CFDIType type)
    {
        try
        {
            // The licence mode is decided once here. The same flag gates four places that must
            // change together: the extra order-number schema table, its book id lookup, its entry
            // in every batch's books list and its extraction for each file.
            bool isMisatix = Global.CONFIG.LicenseSerial.Contains(StringLookup.wk(996496283));
            DAL dal = new DAL { IsMISATIX = isMisatix };

            // Local helper that takes the first SATBooks entry in the current BooksList matching
            // the predicate and returns its DataContent table. BooksList is replaced at the start
            // of every batch, so every call reaches the tables of the batch being built.
            DataTable BookTable(Predicate<SATBooks> match)
            {
                return dal.BooksList.Find(match).DataContent;
            }

            // Copies one column, writing DBNull when the source row's table lacks it. Rows built
            // from receipt datasets of differing shapes therefore still get every listed target
            // column set. The target table must have the column, or the assignment throws.
            void CopyColumn(DataRow target, DataRow source, string column)
            {
                target[column] = source.Table.Columns.Contains(column) ? source[column] : DBNull.Value;
            }

            string separator = StringLookup.wk(996496219);
            string dateFormat = StringLookup.wk(996439066);
            string duplicateMessage = StringLookup.wk(996499151);

            // State reused across files. logInfo and master are replaced for each file. numOrden,
            // mealVoucher and fuelStatement are reassigned by the parsing helpers and passed to
            // every build call.
            LogInfo logInfo = new LogInfo();
            gMasterInfo master = new gMasterInfo();
            gMasterSATBAL masterBal = new gMasterSATBAL();
            masterBal.SetIsMisatix(isMisatix);
            gMasterSATDAL masterDal = new gMasterSATDAL();
            CompanyBAL companyBal = new CompanyBAL();
            CompanyInfo companyInfo = companyBal.GetCompaniaInfo();
            // The general settings are loaded here for the folder paths and loaded again at the
            // start of every batch.
            generalConfig = generalConfigBal.GetGeneralConfigInfo();
            GroupingList groupings = new GroupingBAL().GetAgreupacionesDefault();
            CompanyList companies = new CompanyListBAL().GetEntityObjects();
            NumOrdenInfo numOrden = new NumOrdenInfo();
            MealVoucherInfo mealVoucher = new MealVoucherInfo();
            FuelStatementInfo fuelStatement = new FuelStatementInfo();

            // All four folders follow one rule. When the configured value equals a fixed value
            // from StringLookup, it is placed under the working directory; otherwise it is used as
            // given. Either way the process id is appended as a subfolder. For working directory
            // W, setting S and process 42, the first branch gives W, separator, S, separator, 42,
            // separator, and the second gives S, separator, 42, separator.
            issuedInvoicesFolder = generalConfig.FolderFacturasEmitidas == StringLookup.wk(996496258)
                ? string.Concat(new object[] { GetWorkingDirectory(), separator, generalConfig.FolderFacturasEmitidas, separator, processId, separator })
                : string.Concat(new object[] { generalConfig.FolderFacturasEmitidas, separator, processId, separator });
            receivedInvoicesFolder = generalConfig.FolderFacturasRecibidas == StringLookup.wk(996496211)
                ? string.Concat(new object[] { GetWorkingDirectory(), separator, generalConfig.FolderFacturasRecibidas, separator, processId, separator })
                : string.Concat(new object[] { generalConfig.FolderFacturasRecibidas, separator, processId, separator });
            issuedRetentionsFolder = generalConfig.FolderRetencionesEmitidas == StringLookup.wk(996496235)
                ? string.Concat(new object[] { GetWorkingDirectory(), separator, generalConfig.FolderRetencionesEmitidas, separator, processId, separator })
                : string.Concat(new object[] { generalConfig.FolderRetencionesEmitidas, separator, processId, separator });
            receivedRetentionsFolder = generalConfig.FolderRetencionesRecibidas == StringLookup.wk(996496129)
                ? string.Concat(new object[] { GetWorkingDirectory(), separator, generalConfig.FolderRetencionesRecibidas, separator, processId, separator })
                : string.Concat(new object[] { generalConfig.FolderRetencionesRecibidas, separator, processId, separator });

            // Only the two invoice folders are opened. An Issued type builds its batch file paths
            // inside the issued folder, and any other type inside the received folder.
            DirectoryInfo issuedFolder = new DirectoryInfo(issuedInvoicesFolder);
            DirectoryInfo receivedFolder = new DirectoryInfo(receivedInvoicesFolder);
            DirectoryInfo sourceFolder = type == CFDIType.Issued ? issuedFolder : receivedFolder;

            // Schemas are fetched per book together with a header or detail part name. The voucher
            // and meal-voucher books each get a header and a detail table; the others get a header
            // only. These are the tables wrapped into each batch's books list below.
            string headerPart = StringLookup.wk(996436818);
            string detailPart = StringLookup.wk(996459588);
            DataTable masterTable = masterBal.GetTableSchema(StringLookup.wk(996495903), headerPart);
            DataTable voucherTable = masterBal.GetTableSchema(StringLookup.wk(996428319), headerPart);
            DataTable voucherDetailTable = masterBal.GetTableSchema(StringLookup.wk(996428319), detailPart);
            DataTable transferredTaxTable = masterBal.GetTableSchema(StringLookup.wk(996417701), headerPart);
            DataTable withheldTaxTable = masterBal.GetTableSchema(StringLookup.wk(996419517), headerPart);
            DataTable paymentTable = masterBal.GetTableSchema(StringLookup.wk(996428768), headerPart);
            DataTable paymentDocumentTable = masterBal.GetTableSchema(StringLookup.wk(996428673), headerPart);
            DataTable paymentTaxTable = masterBal.GetTableSchema(StringLookup.wk(996428630), headerPart);
            DataTable paymentTransferredTable = masterBal.GetTableSchema(StringLookup.wk(996428558), headerPart);
            DataTable paymentWithheldTable = masterBal.GetTableSchema(StringLookup.wk(996428658), headerPart);
            DataTable logTable = masterBal.GetTableSchema(StringLookup.wk(996459661), headerPart);
            DataTable receiptTable = masterBal.GetTableSchema(StringLookup.wk(996423436), headerPart);
            DataTable foreignTradeTable = masterBal.GetTableSchema(StringLookup.wk(996423834), headerPart);
            DataTable foreignTradeGoodsTable = masterBal.GetTableSchema(StringLookup.wk(996423808), headerPart);
            DataTable goodsDescriptionTable = masterBal.GetTableSchema(StringLookup.wk(996456362), headerPart);
            DataTable productTaxTable = masterBal.GetTableSchema(StringLookup.wk(996498646), headerPart);
            // Stays null unless the licence flag is set. The matching books-list entry is added
            // under the same condition, so a null table never reaches CreateSatBooks.
            DataTable numOrdenTable = null;
            if (isMisatix)
            {
                numOrdenTable = masterBal.GetTableSchema(StringLookup.wk(996426103), headerPart);
            }
            DataTable mealVoucherTable = masterBal.GetTableSchema(StringLookup.wk(996416179), headerPart);
            DataTable mealVoucherDetailTable = masterBal.GetTableSchema(StringLookup.wk(996416179), detailPart);
            DataTable fuelStatementTable = masterBal.GetTableSchema(StringLookup.wk(996498683), headerPart);

            // Copies each book's id and table names onto the data-layer object, which uses them
            // when it builds and inserts rows. The meal-voucher detail reuses the header's book id
            // and takes only its detail table name from the same book record.
            BookBAL book = new BookBAL();
            BookInfo bookInfo = book.GetBook(StringLookup.wk(996495903));
            dal.Cve_Maestra = bookInfo.Id;
            dal.MaestraTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996428319));
            dal.Cve_Comprobante = bookInfo.Id;
            dal.ComprobanteTableName = bookInfo.HeaderTableName;
            dal.ComprobanteDETTableName = bookInfo.DetailTableName;
            bookInfo = book.GetBook(StringLookup.wk(996417701));
            dal.Cve_ImpuestoTras = bookInfo.Id;
            dal.ImpuestoTrasTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996419517));
            dal.Cve_ImpuestoRet = bookInfo.Id;
            dal.ImpuestoRetTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996428768));
            dal.Cve_Pago = bookInfo.Id;
            dal.PagoTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996428673));
            dal.Cve_PagoDocto = bookInfo.Id;
            dal.PagoDoctoTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996428630));
            dal.Cve_PagoImpuesto = bookInfo.Id;
            dal.PagoImpuestoTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996428558));
            dal.Cve_PagoTras = bookInfo.Id;
            dal.PagoTrasTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996428658));
            dal.Cve_PagoRet = bookInfo.Id;
            dal.PagoRetTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996423436));
            dal.Cve_Recibo = bookInfo.Id;
            dal.ReciboTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996459661));
            dal.Cve_Bitacora = bookInfo.Id;
            dal.BitacoraTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996423834));
            dal.Cve_ComercioExteriorSAT = bookInfo.Id;
            dal.ComercioExteriorSATTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996423808));
            dal.Cve_ComercioExteriorMercanciaSAT = bookInfo.Id;
            dal.ComercioExteriorMercanciaSATTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996456362));
            dal.Cve_MercanciaDescripcionEspecificaSAT = bookInfo.Id;
            dal.MercanciaDescripcionEspecificaSATTableName = bookInfo.HeaderTableName;
            bookInfo = book.GetBook(StringLookup.wk(996498646));
            dal.Cve_ImpuestoProducto = bookInfo.Id;
            dal.ImpuestoProductoTableName = bookInfo.HeaderTableName;
            if (isMisatix)
            {
                bookInfo = book.GetBook(StringLookup.wk(996426103));
                dal.Cve_numOrden = bookInfo.Id;
                dal.numOrdenTableName = bookInfo.HeaderTableName;
            }
            bookInfo = book.GetBook(StringLookup.wk(996416179));
            dal.Cve_ValesDeDespensa = bookInfo.Id;
            dal.ValesDeDespensaTableName = bookInfo.HeaderTableName;
            dal.Cve_ValesDeDespensaDET = bookInfo.Id;
            dal.ValesDeDespensaTableNameDET = bookInfo.DetailTableName;
            bookInfo = book.GetBook(StringLookup.wk(996498683));
            dal.Cve_EstadoDeCuentaCombustible = bookInfo.Id;
            dal.EstadoDeCuentaCombustibleTableName = bookInfo.HeaderTableName;

            // Reads the process flags from the first row of the process table; a table without
            // rows throws here and the outer catch reports it. The two finish flags seed the loop
            // condition and are read again after every batch.
            DataRow processRow = GetProcessTable().Rows[0];
            importClient = Convert.ToBoolean(processRow[StringLookup.wk(996498584)]);
            importSupplier = Convert.ToBoolean(processRow[StringLookup.wk(996498564)]);
            importEmployee = Convert.ToBoolean(processRow[StringLookup.wk(996498606)]);
            importProduct = Convert.ToBoolean(processRow[StringLookup.wk(996498521)]);
            importSupplierProduct = Convert.ToBoolean(processRow[StringLookup.wk(996498500)]);
            importEmployeeConcept = Convert.ToBoolean(processRow[StringLookup.wk(996498537)]);
            importFinished = Convert.ToBoolean(processRow[StringLookup.wk(996498445)]);
            downloadFinished = Convert.ToBoolean(processRow[StringLookup.wk(996498486)]);
            // When true, files that were imported successfully or reported as duplicates stay in
            // the source folder instead of being deleted.
            bool keepFiles = Convert.ToBoolean(processRow[StringLookup.wk(996498465)]);

            // The catalog importer gets the same six flags, read again from the process row. A
            // file's XML is fed to it only when at least one of them is true, and ImportData runs
            // once per batch.
            utilImport = new UtilImport
            {
                CallBack = new CLS_BackgroundCallBack(),
                CompanyInfo = companyInfo,
                ImportClient = Convert.ToBoolean(processRow[StringLookup.wk(996498584)]),
                ImportProduct = Convert.ToBoolean(processRow[StringLookup.wk(996498521)]),
                ImportSupplier = Convert.ToBoolean(processRow[StringLookup.wk(996498564)]),
                ImportSupplierProduct = Convert.ToBoolean(processRow[StringLookup.wk(996498500)]),
                ImportEmployee = Convert.ToBoolean(processRow[StringLookup.wk(996498606)]),
                ImportEmployeeConcept = Convert.ToBoolean(processRow[StringLookup.wk(996498537)])
            };
            InitializeBookDatasets(masterBal);

            // Each entry yields a column name passed to CopyColumn, in this order, before the
            // stamp-date column; the second array lists the columns copied after it. Adding an
            // entry here makes that target column be filled, with DBNull when the receipt dataset
            // lacks it.
            int[] receiptColumnsBeforeStamp =
            {
                996471647, 996471627, 996471671, 996471648, 996471563, 996471605, 996474079, 996441907,
                996474056, 996474097, 996473990, 996468165, 996474035, 996473951, 996473929, 996473973,
                996442046, 996473952, 996473867, 996473897, 996474321, 996474364, 996474340, 996474254,
                996441997, 996474300, 996474278, 996474201, 996474239, 996474214, 996474130, 996474173,
                996474157, 996474579, 996474565, 996474601, 996474516, 996474496, 996474541, 996429512,
                996474458, 996474439, 996474487, 996474472, 996474386, 996474372, 996474418, 996474401,
                996474827, 996474876, 996474861, 996474782, 996474767, 996474807, 996474787, 996474700,
                996474738
            };
            int[] receiptColumnsAfterStamp =
            {
                996474624, 996474662, 996473038, 996473080, 996473010, 996472926, 996441858, 996472907,
                996472946, 996429560, 996472860, 996472892, 996472864, 996473288, 996473332, 996473235,
                996473275, 996473252, 996473168, 996473207, 996473119, 996473089, 996473125, 996473544,
                996473580, 996473483, 996473523, 996473430, 996473470, 996473440, 996473344, 996473384,
                996473803, 996473835, 996473741, 996473773, 996473684, 996473715, 996473618, 996473656,
                996459731, 996459769
            };

            // Per-batch collections, created again at the start of every pass. The imported UUIDs
            // drive the insert and the status update, the failed UUIDs are gathered in the
            // per-file catch, and approvedList holds two-element arrays that are passed to
            // MarkMasterCancelled.
            List<string> importedUuids = new List<string>();
            List<string> failedUuids = new List<string>();
            List<string[]> approvedList = new List<string[]>();
            // Starts at 1 so the first pass runs even when both finish flags are already true.
            int pending = 1;

            // Keeps polling while the download is still running, the import is not flagged
            // finished, or the last batch returned rows. With both flags true and a batch of 0
            // rows, the loop ends. With both flags true but a batch of 25 rows, it runs once more
            // to pick up anything left.
            while (!downloadFinished || !importFinished || pending > 0)
            {
                // Gives each batch a new books list that replaces the previous batch's list,
                // pairing each schema table with a book key. BookTable searches this list with
                // Find, so the first entry that matches a predicate wins.
                dal.BooksList = new List<SATBooks>();
                dal.BooksList.Add(CreateSatBooks(masterTable, StringLookup.wk(996495903)));
                dal.BooksList.Add(CreateSatBooks(voucherTable, StringLookup.wk(996428319)));
                dal.BooksList.Add(CreateSatBooks(voucherDetailTable, StringLookup.wk(996459613)));
                dal.BooksList.Add(CreateSatBooks(transferredTaxTable, StringLookup.wk(996417701)));
                dal.BooksList.Add(CreateSatBooks(withheldTaxTable, StringLookup.wk(996419517)));
                dal.BooksList.Add(CreateSatBooks(paymentTable, StringLookup.wk(996498897)));
                dal.BooksList.Add(CreateSatBooks(paymentDocumentTable, StringLookup.wk(996498933)));
                dal.BooksList.Add(CreateSatBooks(paymentTaxTable, StringLookup.wk(996498829)));
                dal.BooksList.Add(CreateSatBooks(paymentTransferredTable, StringLookup.wk(996498860)));
                dal.BooksList.Add(CreateSatBooks(paymentWithheldTable, StringLookup.wk(996498764)));
                dal.BooksList.Add(CreateSatBooks(receiptTable, StringLookup.wk(996423436)));
                dal.BooksList.Add(CreateSatBooks(logTable, StringLookup.wk(996459661)));
                dal.BooksList.Add(CreateSatBooks(foreignTradeTable, StringLookup.wk(996423834)));
                dal.BooksList.Add(CreateSatBooks(foreignTradeGoodsTable, StringLookup.wk(996423808)));
                dal.BooksList.Add(CreateSatBooks(goodsDescriptionTable, StringLookup.wk(996456362)));
                dal.BooksList.Add(CreateSatBooks(productTaxTable, StringLookup.wk(996498646)));
                if (isMisatix)
                {
                    dal.BooksList.Add(CreateSatBooks(numOrdenTable, StringLookup.wk(996426103)));
                }
                dal.BooksList.Add(CreateSatBooks(mealVoucherTable, StringLookup.wk(996416179)));
                dal.BooksList.Add(CreateSatBooks(mealVoucherDetailTable, StringLookup.wk(996498795)));
                dal.BooksList.Add(CreateSatBooks(fuelStatementTable, StringLookup.wk(996498683)));

                // Row counters restart at 0 every batch. The receipt code indexes rows by id, as
                // in Rows[IdMaestra - 1] and Rows[IdComprobante - 1], which relies on a row's
                // position and its id staying equal within a batch.
                dal.IdMaestra = 0;
                dal.IdComprobante = 0;
                dal.IdImpuestoTras = 0;
                dal.IdImpuestoRet = 0;
                dal.IdPago = 0;
                dal.IdPagoDocto = 0;
                dal.IdPagoImpuesto = 0;
                dal.IdPagoRet = 0;
                dal.IdPagoTras = 0;
                dal.IdRecibo = 0;
                dal.IdBitacora = 0;
                dal.IdComercioExteriorSAT = 0;
                dal.IdComercioExteriorMercanciaSAT = 0;
                dal.IdMercanciaDescripcionEspecificaSAT = 0;
                dal.IdImpuestoProducto = 0;
                dal.IdnumOrden = 0;
                dal.IdValesDeDespensa = 0;
                dal.IdValesDeDespensaDET = 0;
                dal.IdEstadoDeCuentaCombustible = 0;

                importedUuids = new List<string>();
                failedUuids = new List<string>();
                approvedList = new List<string[]>();
                List<string> files = new List<string>();

                // Fetches at most downloadBatch records for this process and type. A null result
                // is treated like an empty batch: pending becomes 0 and the loop sleeps before
                // polling again.
                DataTable downloaded = dal.GetDownloadedCFDIs(processId, (int)type, downloadBatch);
                pending = downloaded != null ? downloaded.Rows.Count : 0;

                if (downloaded != null && downloaded.Rows.Count > 0)
                {
                    foreach (DataRow downloadedRow in downloaded.Rows)
                    {
                        // Each record yields a file path inside the source folder, formatted from
                        // the folder and the record's file-name column. Records whose flag column
                        // is true also add a pair made of that same column and a second column
                        // (empty when it is DBNull); these pairs feed MarkMasterCancelled after
                        // the batch.
                        files.Add(string.Format(StringLookup.wk(996498703), sourceFolder.FullName, downloadedRow[StringLookup.wk(996438229)].ToString()));
                        if ((bool)downloadedRow[StringLookup.wk(996498750)])
                        {
                            approvedList.Add(new string[]
                            {
                                downloadedRow[StringLookup.wk(996438229)].ToString(),
                                downloadedRow[StringLookup.wk(996498734)] == DBNull.Value ? string.Empty : downloadedRow[StringLookup.wk(996498734)].ToString()
                            });
                        }
                    }
                }

                // Loaded again each batch, so changes to the settings, such as the fuel-statement
                // option checked per file, take effect from the next batch on.
                generalConfig = generalConfigBal.GetGeneralConfigInfo();

                foreach (string file in files)
                {
                    // Incremented for every file, failed and missing ones included. It is compared
                    // with maxFilesPerProcess only after the batch ends, so the count can pass the
                    // limit by part of a batch before the hand-off.
                    filesProcessed++;
                    string fileError = string.Empty;
                    // Set to false only when the file is absent; the finally block then skips the
                    // folder handling and reports the failure directly.
                    bool fileFound = true;

                    try
                    {
                        try
                        {
                            // Takes the text between the last separator and the last occurrence of
                            // a second marker string as the working UUID. If the last separator is
                            // at index 10 and the marker at index 47, Substring(11, 36) returns
                            // the 36 characters between them. The value is replaced by the parsed
                            // UUID once the XML is read, so errors raised before parsing report
                            // this file-name-based value.
                            currentUuid = file.Substring(file.LastIndexOf(separator) + 1, file.LastIndexOf(StringLookup.wk(996499159)) - file.LastIndexOf(separator) - 1);

                            if (!File.Exists(file))
                            {
                                fileFound = false;
                                throw new Exception(StringLookup.wk(996496351));
                            }

                            // Duplicates are reported with duplicateMessage. The finally block
                            // treats that text like success when cleaning up the file, and passes
                            // true to UpdateProcessCfdi for it.
                            if (dal.ExistgMaestra(currentUuid))
                            {
                                throw new Exception(duplicateMessage);
                            }

                            logInfo = new LogInfo();
                            // Set to null so that, when validation fails before a master object
                            // exists, the log row in the finally block falls back to empty XML and
                            // the default origin.
                            master = null;
                            // A new reader is created for each file. Its tax, payment and
                            // foreign-trade lists are read after the version-specific parse calls
                            // below, on this same instance.
                            IoXmlBAL ioXml = new IoXmlBAL { FacturakInfo = companyInfo, GralConfig = generalConfig, AgrupacionesList = groupings, CompanyList = companies };

                            if (ioXml.IsValid(file))
                            {
                                master = new gMasterInfo();
                                master.XML = ioXml.ReadTextFile(file, (Encoding)null);
                                ComprobanteInfo voucherInfo = ZalrevikIoXmlBAL.CreategComprobanteObject((ComprobanteInfo)null, master, 0);
                                BI33.Comprobante cfdi33 = new BI33.Comprobante();
                                BI.Comprobante cfdi32 = new BI.Comprobante();
                                // Only the version string equal to the value from StringLookup
                                // takes the 3.3 path; every other value, an unrecognised one
                                // included, is parsed with the 3.2 types. Both paths fill master,
                                // apply the local tax setters and build voucherInfo from the file.
                                // cfdi33 and cfdi32 are kept because the receipt branch below maps
                                // from one of them.
                                string version = masterBal.GetVersionComprobante(master.XML);

                                if (version == StringLookup.wk(996471509))
                                {
                                    cfdi33 = BI33.Comprobante.LoadFromFile(file);
                                    master = ioXml.GetXMLInfo3_3(master, cfdi33, logInfo);
                                    ioXml.SetImpuestoISH(ref master, cfdi33);
                                    ioXml.SetRetencionesLocales33(cfdi33);
                                    ioXml.SetTrasladosLocales33(cfdi33);
                                    voucherInfo = ioXml.CreategComprobanteObject3_3(voucherInfo, cfdi33, file);
                                }
                                else
                                {
                                    cfdi32 = BI.Comprobante.LoadFromFile(file);
                                    master = ioXml.GetXMLInfo(master, cfdi32, logInfo);
                                    ioXml.SetImpuestoISH(ref master, cfdi32);
                                    ioXml.SetTrasladosLocales32(cfdi32);
                                    voucherInfo = ZalrevikIoXmlBAL.CreategComprobanteObject(voucherInfo, cfdi32, file);
                                }

                                // From here on currentUuid is the UUID read from the document.
                                // This is the value that goes into importedUuids, even when the
                                // payment loop below suffixes master.uuid.
                                currentUuid = master.uuid;
                                if (isMisatix)
                                {
                                    numOrden = ExtractNumOrden(master, numOrden);
                                }
                                // mealVoucher is replaced for every file, while fuelStatement is
                                // parsed only when the setting is on. A null fuel statement sets a
                                // flag on the data-layer object before the build call.
                                mealVoucher = ParseVoucher(master);
                                if (generalConfig.EstadoDeCuentaCombustible)
                                {
                                    fuelStatement = ParseFuelStatement(master);
                                    if (fuelStatement == null)
                                    {
                                        dal.IsNullEstadoDeCuentaCombustible = true;
                                    }
                                }

                                var transferredTaxes = ioXml.GetImpuestosTrasladados();
                                var withheldTaxes = ioXml.GetImpuestosRetenidos();
                                PaymentList payments = ioXml.GetPagos();
                                var foreignTrade = ioXml.GetComercioExteriorList();

                                // With no payments, a single build call covers the whole document.
                                // A non-empty error string from the data layer becomes an
                                // exception, so the file counts as failed.
                                if (payments.Count == 0)
                                {
                                    string buildError = dal.BuildDataSATBooks(master, voucherInfo, transferredTaxes, withheldTaxes, payments, foreignTrade, numOrden, mealVoucher, fuelStatement);
                                    if (!string.IsNullOrEmpty(buildError))
                                    {
                                        throw new Exception(buildError);
                                    }
                                }
                                else
                                {
                                    // Each payment gets its own build call with a one-item list.
                                    // From the second payment on, master.XML is cleared and the
                                    // UUID on both master and voucherInfo is formatted from the
                                    // original UUID and the index. Three payments give build calls
                                    // with UUID U, then the formatted value for U and 1, then for
                                    // U and 2. Any build error aborts the file through the catch.
                                    string originalUuid = master.uuid;
                                    string originalXml = master.XML;
                                    for (int paymentIndex = 0; paymentIndex < payments.Count; paymentIndex++)
                                    {
                                        PaymentList singlePayment = new PaymentList();
                                        singlePayment.Add(payments[paymentIndex]);
                                        if (paymentIndex > 0)
                                        {
                                            master.XML = null;
                                            master.uuid = string.Format(StringLookup.wk(996499184), originalUuid, paymentIndex.ToString());
                                            voucherInfo.UUID = string.Format(StringLookup.wk(996499184), originalUuid, paymentIndex.ToString());
                                        }
                                        string buildError = dal.BuildDataSATBooks(master, voucherInfo, transferredTaxes, withheldTaxes, singlePayment, foreignTrade, numOrden, mealVoucher, fuelStatement);
                                        if (!string.IsNullOrEmpty(buildError))
                                        {
                                            throw new Exception(buildError);
                                        }
                                    }
                                    // The XML is restored only when the loop cleared it, that is
                                    // with two or more payments, so the log row and the catalog
                                    // import still see the document text. master.uuid keeps the
                                    // last suffixed value.
                                    if (string.IsNullOrEmpty(master.XML))
                                    {
                                        master.XML = originalXml;
                                    }
                                }

                                // Receipt branch, entered only when master.Origen equals a value
                                // from StringLookup. A 3.3 document is mapped field by field into
                                // a 3.2-shaped object for the receipt layer: the receiver address
                                // fields are set to empty strings rather than left null, and
                                // TipoCambio becomes text. A 3.2 document is passed on exactly as
                                // it was loaded.
                                if (master.Origen == StringLookup.wk(996471523))
                                {
                                    ReceiptBAL receiptBal = new ReceiptBAL();
                                    BI.Comprobante legacyCfdi = new BI.Comprobante();

                                    if (version == StringLookup.wk(996471509))
                                    {
                                        legacyCfdi.Complemento = new BI.ComprobanteComplemento();
                                        legacyCfdi.Complemento.Any = cfdi33.Complemento.Any;
                                        legacyCfdi.Emisor = new BI.ComprobanteEmisor();
                                        legacyCfdi.Emisor.rfc = cfdi33.Emisor.Rfc;
                                        legacyCfdi.Emisor.nombre = cfdi33.Emisor.Nombre;
                                        legacyCfdi.Receptor = new BI.ComprobanteReceptor();
                                        legacyCfdi.Receptor.rfc = cfdi33.Receptor.Rfc;
                                        legacyCfdi.Receptor.nombre = cfdi33.Receptor.Nombre;
                                        legacyCfdi.Receptor.Domicilio = new BI.t_Ubicacion();
                                        legacyCfdi.Receptor.Domicilio.calle = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.noExterior = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.noInterior = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.referencia = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.colonia = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.localidad = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.municipio = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.estado = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.pais = string.Empty;
                                        legacyCfdi.Receptor.Domicilio.codigoPostal = string.Empty;
                                        legacyCfdi.serie = cfdi33.Serie;
                                        legacyCfdi.folio = cfdi33.Folio;
                                        legacyCfdi.Moneda = cfdi33.Moneda;
                                        legacyCfdi.TipoCambio = cfdi33.TipoCambio.ToString();
                                        legacyCfdi.metodoDePago = cfdi33.MetodoPago;
                                        legacyCfdi.condicionesDePago = cfdi33.CondicionesDePago;
                                        legacyCfdi.formaDePago = cfdi33.FormaPago;
                                        legacyCfdi.subTotal = cfdi33.SubTotal;
                                        legacyCfdi.total = cfdi33.Total;
                                        legacyCfdi.Conceptos = new List<BI.ComprobanteConcepto>();
                                        foreach (BI33.ComprobanteConcepto concept in cfdi33.Conceptos)
                                        {
                                            BI.ComprobanteConcepto legacyConcept = new BI.ComprobanteConcepto();
                                            legacyConcept.cantidad = concept.Cantidad;
                                            legacyConcept.descripcion = concept.Descripcion;
                                            legacyConcept.importe = concept.Importe;
                                            legacyConcept.noIdentificacion = concept.NoIdentificacion;
                                            legacyConcept.unidad = concept.ClaveUnidad;
                                            legacyConcept.valorUnitario = concept.ValorUnitario;
                                            legacyCfdi.Conceptos.Add(legacyConcept);
                                        }
                                        legacyCfdi.Conceptos[0].descripcion = cfdi33.Conceptos[0].Descripcion;
                                    }
                                    else
                                    {
                                        legacyCfdi = cfdi32;
                                    }

                                    // The list stays empty, and the block below is skipped, unless
                                    // the XML read into the DataSet has the named table with at
                                    // least one row and the version column. The version value then
                                    // chooses between the two receipt dataset builders.
                                    BookDataSetList receiptDatasets = new BookDataSetList();
                                    DataSet xmlData = new DataSet();
                                    xmlData.ReadXml(file);

                                    string payrollTable = StringLookup.wk(996471473);
                                    string payrollVersionColumn = StringLookup.wk(996471460);
                                    if (xmlData != null && xmlData.Tables.Contains(payrollTable) && xmlData.Tables[payrollTable].Rows.Count > 0 && xmlData.Tables[payrollTable].Columns.Contains(payrollVersionColumn))
                                    {
                                        if (xmlData.Tables[payrollTable].Rows[0][payrollVersionColumn].ToString() == StringLookup.wk(996471435))
                                        {
                                            receiptDatasets = receiptBal.GetNomina12BookDataSet_List(file, legacyCfdi, master.uuid);
                                        }
                                        else
                                        {
                                            receiptDatasets = receiptBal.GetNominaBookDataSet_List(file, legacyCfdi, master.uuid);
                                        }
                                    }

                                    // Each dataset yields one set of receipt rows. The first
                                    // dataset uses the master and voucher rows the build call just
                                    // made. Every later one clones them, so each receipt ends up
                                    // with its own pair.
                                    if (receiptDatasets.Count > 0)
                                    {
                                        string uuidColumn = StringLookup.wk(996474011);
                                        string paymentDateColumn = StringLookup.wk(996474738);
                                        string rfcColumn = StringLookup.wk(996474157);
                                        string deductionColumn = StringLookup.wk(996441858);
                                        string perceptionColumn = StringLookup.wk(996429560);
                                        string netColumn = StringLookup.wk(996441877);
                                        string idColumn = StringLookup.wk(996442011);
                                        string masterIdColumn = StringLookup.wk(996426572);
                                        string fullUuidColumn = StringLookup.wk(996441955);
                                        int receiptIndex = 0;

                                        foreach (BookDataSet receiptDataset in receiptDatasets)
                                        {
                                            // Only the first header row supplies the UUID, payment
                                            // date, RFC and totals, but every header row is still
                                            // copied into the receipt table below.
                                            DataRow header = receiptDataset.HeaderTable.Rows[0];

                                            string receiptUuid = header[uuidColumn] != DBNull.Value ? header[uuidColumn].ToString() : string.Empty;
                                            // Later receipts get a distinct UUID. The plain form
                                            // of master.uuid, with a StringLookup substring
                                            // removed, is replaced inside the header UUID by a
                                            // value formatted from it and the receipt index, for
                                            // example index 2 for the third dataset.
                                            if (receiptIndex > 0)
                                            {
                                                string plainUuid = master.uuid.Replace(StringLookup.wk(996499170), string.Empty);
                                                receiptUuid = receiptUuid.Replace(plainUuid, string.Format(StringLookup.wk(996499098), plainUuid, receiptIndex.ToString()));
                                            }

                                            // Missing totals count as 0, and net is perception
                                            // minus deduction. Perception 15000.50 and deduction
                                            // 2300.25 give 12700.25; a missing deduction leaves
                                            // net equal to perception.
                                            string paymentDate = header[paymentDateColumn] == DBNull.Value
                                                ? string.Empty
                                                : Convert.ToDateTime(header[paymentDateColumn]).ToString(dateFormat);
                                            string receiverRfc = header[rfcColumn] != DBNull.Value ? header[rfcColumn].ToString() : string.Empty;
                                            double deductionTotal = header[deductionColumn] != DBNull.Value ? Convert.ToDouble(header[deductionColumn].ToString()) : 0d;
                                            double perceptionTotal = header[perceptionColumn] != DBNull.Value ? Convert.ToDouble(header[perceptionColumn].ToString()) : 0d;
                                            double netTotal = perceptionTotal - deductionTotal;

                                            foreach (DataRow source in receiptDataset.HeaderTable.Rows)
                                            {
                                                DataRow receiptRow = receiptTable.NewRow();
                                                // Each copied header row takes the next receipt id
                                                // and advances IdRecibo, so receipt ids stay
                                                // consecutive across the whole batch.
                                                receiptRow[idColumn] = dal.IdRecibo;
                                                receiptRow[StringLookup.wk(996471803)] = dal.Cve_Recibo;
                                                receiptRow[StringLookup.wk(996473060)] = dal.Cve_Comprobante;
                                                receiptRow[StringLookup.wk(996471788)] = DateTime.Now.ToString(dateFormat);
                                                receiptRow[StringLookup.wk(996471709)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
                                                receiptRow[StringLookup.wk(996471695)] = 0;
                                                receiptRow[StringLookup.wk(996471741)] = 0;
                                                receiptRow[StringLookup.wk(996471726)] = 1;
                                                receiptRow[uuidColumn] = receiptUuid;
                                                // Links the receipt to a voucher row id. The first
                                                // receipt points to IdComprobante - 1, the row the
                                                // build call just added. A later receipt points to
                                                // IdComprobante, the id the clone below is about to
                                                // take. With IdComprobante at 5, receipt 0 points to
                                                // 4, receipt 1 to 5, and, once the clone advances
                                                // the counter to 6, receipt 2 to 6.
                                                receiptRow[StringLookup.wk(996472969)] = dal.IdComprobante - (receiptIndex != 0 ? 0 : 1);

                                                // The two arrays fix the column copy order, with the
                                                // stamp-date column handled between them.
                                                foreach (int columnKey in receiptColumnsBeforeStamp)
                                                {
                                                    CopyColumn(receiptRow, source, StringLookup.wk(columnKey));
                                                }

                                                string stampDateColumn = StringLookup.wk(996474655);
                                                CopyColumn(receiptRow, source, stampDateColumn);
                                                // The stamp date is reformatted with dateFormat only
                                                // when the source supplied a value; otherwise the
                                                // DBNull written by CopyColumn stays.
                                                if (receiptRow[stampDateColumn] != DBNull.Value)
                                                {
                                                    receiptRow[stampDateColumn] = Convert.ToDateTime(source[stampDateColumn]).ToString(dateFormat);
                                                }

                                                foreach (int columnKey in receiptColumnsAfterStamp)
                                                {
                                                    CopyColumn(receiptRow, source, StringLookup.wk(columnKey));
                                                }

                                                receiptTable.Rows.Add(receiptRow);
                                                dal.IdRecibo++;
                                            }

                                            // For every receipt after the first, the master row at
                                            // IdMaestra - 1 is cloned and IdMaestra advances. Then
                                            // the voucher row at IdComprobante - 1 is cloned
                                            // before that counter moves. Both clones therefore
                                            // start from the previous receipt's rows, whose edited
                                            // fields are overwritten below.
                                            if (receiptIndex > 0)
                                            {
                                                BookTable(PredicateCache.Shared.ph).Rows.Add(CloneRow(BookTable(PredicateCache.Shared.pi), dal.IdMaestra - 1));
                                                dal.IdMaestra++;
                                                BookTable(PredicateCache.Shared.pj).Rows.Add(CloneRow(BookTable(PredicateCache.Shared.pk), dal.IdComprobante - 1));

                                                // Detail rows that match the filter formatted with
                                                // the previous voucher id are copied column by
                                                // column. The copied row is then taken as the last
                                                // row of the table it was added to, and its id
                                                // column is set to the current IdComprobante, the id
                                                // the cloned voucher row has once the counter
                                                // advances.
                                                foreach (DataRow detailRow in BookTable(PredicateCache.Shared.pl).Select(string.Format(StringLookup.wk(996499085), dal.IdComprobante - 1)))
                                                {
                                                    DataRow detailCopy = BookTable(PredicateCache.Shared.pm).NewRow();
                                                    foreach (DataColumn column in BookTable(PredicateCache.Shared.pn).Columns)
                                                    {
                                                        detailCopy[column.ColumnName] = detailRow[column.ColumnName];
                                                    }
                                                    BookTable(PredicateCache.Shared.po).Rows.Add(detailCopy);
                                                    BookTable(PredicateCache.Shared.pp).Rows[BookTable(PredicateCache.Shared.pq).Rows.Count - 1].BeginEdit();
                                                    BookTable(PredicateCache.Shared.pr).Rows[BookTable(PredicateCache.Shared.ps).Rows.Count - 1][idColumn] = dal.IdComprobante;
                                                    BookTable(PredicateCache.Shared.pt).Rows[BookTable(PredicateCache.Shared.pu).Rows.Count - 1].EndEdit();
                                                }

                                                // After the counter advances, the row at
                                                // IdComprobante - 1 is the clone. It gets IdMaestra
                                                // - 1, the master clone made above, and a full UUID
                                                // formatted from master.uuid and the receipt index.
                                                dal.IdComprobante++;
                                                BookTable(PredicateCache.Shared.pv).Rows[dal.IdComprobante - 1].BeginEdit();
                                                BookTable(PredicateCache.Shared.pw).Rows[dal.IdComprobante - 1][masterIdColumn] = dal.IdMaestra - 1;
                                                BookTable(PredicateCache.Shared.px).Rows[dal.IdComprobante - 1][fullUuidColumn] = string.Format(StringLookup.wk(996499184), master.uuid, receiptIndex.ToString());
                                                BookTable(PredicateCache.Shared.py).Rows[dal.IdComprobante - 1].EndEdit();
                                            }

                                            // The current master row (the original for the first
                                            // receipt, its clone afterwards) gets this receipt's
                                            // UUID, first concept description, payment date, RFC
                                            // and totals. The full-UUID column is overwritten only
                                            // for later receipts, so the first keeps whatever the
                                            // build call wrote.
                                            BookTable(PredicateCache.Shared.pz).Rows[dal.IdMaestra - 1].BeginEdit();
                                            BookTable(PredicateCache.Shared.qa).Rows[dal.IdMaestra - 1][uuidColumn] = receiptUuid;
                                            BookTable(PredicateCache.Shared.qb).Rows[dal.IdMaestra - 1][StringLookup.wk(996471647)] = legacyCfdi.Conceptos[0].descripcion;
                                            BookTable(PredicateCache.Shared.qc).Rows[dal.IdMaestra - 1][paymentDateColumn] = paymentDate;
                                            BookTable(PredicateCache.Shared.qd).Rows[dal.IdMaestra - 1][rfcColumn] = receiverRfc;
                                            if (receiptIndex > 0)
                                            {
                                                BookTable(PredicateCache.Shared.qe).Rows[dal.IdMaestra - 1][fullUuidColumn] = string.Format(StringLookup.wk(996499184), master.uuid, receiptIndex.ToString());
                                            }
                                            BookTable(PredicateCache.Shared.qf).Rows[dal.IdMaestra - 1][deductionColumn] = deductionTotal;
                                            BookTable(PredicateCache.Shared.qg).Rows[dal.IdMaestra - 1][perceptionColumn] = perceptionTotal;
                                            BookTable(PredicateCache.Shared.qh).Rows[dal.IdMaestra - 1][netColumn] = netTotal;
                                            BookTable(PredicateCache.Shared.qi).Rows[dal.IdMaestra - 1].EndEdit();

                                            // The same three totals go onto the current voucher
                                            // row, so the master and voucher rows carry matching
                                            // amounts.
                                            BookTable(PredicateCache.Shared.qj).Rows[dal.IdComprobante - 1].BeginEdit();
                                            BookTable(PredicateCache.Shared.qk).Rows[dal.IdComprobante - 1][deductionColumn] = deductionTotal;
                                            BookTable(PredicateCache.Shared.ql).Rows[dal.IdComprobante - 1][perceptionColumn] = perceptionTotal;
                                            BookTable(PredicateCache.Shared.qm).Rows[dal.IdComprobante - 1][netColumn] = netTotal;
                                            BookTable(PredicateCache.Shared.qn).Rows[dal.IdComprobante - 1].EndEdit();

                                            receiptIndex++;
                                        }
                                    }
                                }

                                // Reached only when parsing and building succeeded, so only these
                                // UUIDs take part in the batch insert and the status update below.
                                importedUuids.Add(currentUuid);

                                // The catalog importer reads a document only when it still has XML
                                // text and at least one catalog flag is on. Because the payment
                                // loop restores the XML, each imported document is read once here.
                                if (!string.IsNullOrEmpty(master.XML))
                                {
                                    if (utilImport.ImportClient || utilImport.ImportProduct || utilImport.ImportSupplier || utilImport.ImportSupplierProduct || utilImport.ImportEmployee || utilImport.ImportEmployeeConcept)
                                    {
                                        utilImport.ReadXML(master.XML, 0);
                                    }
                                }
                            }
                            else
                            {
                                // An invalid file never creates a master object, so its log row
                                // records empty XML and the default origin.
                                throw new Exception("El archivo XML no es válido");
                            }
                        }
                        catch (Exception ex)
                        {
                            // The message is limited to 400 characters with the given suffix and
                            // escaped for SQL before it is stored, and the file's working UUID is
                            // recorded as failed.
                            fileError = DBTools.sqlEscape(DBTools.StringLimit(ex.Message, 400, StringLookup.wk(996499131)));
                            failedUuids.Add(currentUuid);
                        }
                    }
                    finally
                    {
                        // Runs for every file, successful or not. When the file existed, any
                        // earlier file of the same name in the error folder is removed first,
                        // because File.Move fails when the destination already exists.
                        if (fileFound)
                        {
                            // The error folder is built from the issued-invoices folder setting
                            // for both CFDI types and is created when absent.
                            string errorFolder = string.Format(StringLookup.wk(996499121), generalConfig.FolderFacturasEmitidas);
                            if (!Directory.Exists(errorFolder))
                            {
                                Directory.CreateDirectory(errorFolder);
                            }

                            string errorFile = Path.Combine(errorFolder, string.Format(StringLookup.wk(996421103), currentUuid));
                            if (File.Exists(errorFile))
                            {
                                File.Delete(errorFile);
                            }

                            // Successful and duplicate files are deleted unless keepFiles is set.
                            // Any other failure moves the file into the error folder, and the
                            // error file path is appended to the message so the report shows where
                            // the file went.
                            if (string.IsNullOrEmpty(fileError) || fileError == duplicateMessage)
                            {
                                if (!keepFiles && File.Exists(file))
                                {
                                    File.Delete(file);
                                }
                            }
                            else if (File.Exists(file))
                            {
                                File.Move(file, errorFile);
                            }

                            if (!string.IsNullOrEmpty(fileError) && fileError != duplicateMessage)
                            {
                                fileError = string.Format(StringLookup.wk(996499029), fileError, errorFile);
                            }

                            // UpdateProcessCfdi is called here only for failures, with true for
                            // duplicates; successes are reported for the whole batch after the
                            // insert. A missing file always reports false with its message.
                            if (!string.IsNullOrEmpty(fileError))
                            {
                                UpdateProcessCfdi(fileError == duplicateMessage, fileError, currentUuid);
                            }
                        }
                        else
                        {
                            UpdateProcessCfdi(false, fileError, currentUuid);
                        }

                        // Every file gets one log row, failures included. Only a successful file
                        // links the row to the master id IdMaestra - 1. The log counter then
                        // advances, so log ids stay consecutive within the batch.
                        DataRow logRow = BookTable(PredicateCache.Shared.qo).NewRow();
                        logRow[StringLookup.wk(996442011)] = dal.IdBitacora;
                        if (string.IsNullOrEmpty(fileError))
                        {
                            logRow[StringLookup.wk(996426572)] = dal.IdMaestra - 1;
                        }
                        logRow[StringLookup.wk(996471803)] = dal.Cve_Bitacora;
                        logRow[StringLookup.wk(996471788)] = DateTime.Now.ToString(dateFormat);
                        logRow[StringLookup.wk(996471709)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
                        logRow[StringLookup.wk(996471695)] = 0;
                        logRow[StringLookup.wk(996471741)] = 0;
                        logRow[StringLookup.wk(996471726)] = 1;
                        logRow[StringLookup.wk(996426748)] = string.Format(StringLookup.wk(996421103), currentUuid);
                        logRow[StringLookup.wk(996426685)] = DateTime.Now.ToString(dateFormat);
                        logRow[StringLookup.wk(996426643)] = file;
                        // When there is no master object, or it has no XML or origin, the XML
                        // column gets an empty string and the origin column a fixed default.
                        if (master != null)
                        {
                            logRow[StringLookup.wk(996426519)] = string.IsNullOrEmpty(master.XML) ? string.Empty : master.XML;
                            logRow[StringLookup.wk(996426616)] = string.IsNullOrEmpty(master.Origen) ? StringLookup.wk(996421048) : master.Origen;
                        }
                        else
                        {
                            logRow[StringLookup.wk(996426519)] = string.Empty;
                            logRow[StringLookup.wk(996426616)] = StringLookup.wk(996421048);
                        }
                        logRow[StringLookup.wk(996429017)] = DateTime.Now.ToString(dateFormat);
                        logRow[StringLookup.wk(996426702)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                        logRow[StringLookup.wk(996426557)] = StringLookup.wk(996421030);
                        BookTable(PredicateCache.Shared.qp).Rows.Add(logRow);
                        dal.IdBitacora++;
                    }
                }

                // Books are inserted once per batch, and only when at least one file succeeded. A
                // batch of only failures skips both the insert and the status update.
                string insertError = importedUuids.Count > 0 ? dal.InsertBooksSAT() : string.Empty;

                if (importedUuids.Count > 0)
                {
                    // All imported UUIDs in a batch share one outcome. An insert error marks every
                    // one of them as failed with that message and writes it to the SAT log;
                    // otherwise all are marked done.
                    if (string.IsNullOrEmpty(insertError))
                    {
                        dal.SetCFDIStatusByUUIDs(processId, JoinStrings(importedUuids), true, string.Empty);
                        dal.InsertBitacoraSAT(StringLookup.wk(996439139));
                    }
                    else
                    {
                        dal.SetCFDIStatusByUUIDs(processId, JoinStrings(importedUuids), false, insertError);
                        dal.InsertBitacoraSAT(insertError);
                    }
                }

                // Runs every batch, after the books are stored, even when nothing was imported.
                utilImport.ImportData();

                // The pairs gathered from the batch records are applied only after the insert.
                if (approvedList.Count > 0)
                {
                    MarkMasterCancelled(approvedList);
                }

                // Only received imports run this extra save of what the master data layer returns
                // for the process.
                if (type == CFDIType.Received)
                {
                    masterDal.Save4(masterDal.GetComprobanteCancelado(processId));
                }

                // Past the file limit, the run hands off. The current settings are reset to this
                // process id, LaunchImport or LaunchImportReceived starts a background thread for
                // the same type, and the marker exception ends this run. The outer finally sees
                // the marker and skips its status update, leaving status updates to the new run.
                if (filesProcessed >= maxFilesPerProcess)
                {
                    SatProcess.CurrentSettings = new SatProcessInfo();
                    SatProcess.CurrentSettings.Id = processId;
                    if (type == CFDIType.Issued)
                    {
                        SatProcess.LaunchImport();
                    }
                    if (type == CFDIType.Received)
                    {
                        SatProcess.LaunchImportReceived();
                    }
                    throw new Exception(newProcessMarker);
                }

                // The finish flags are read again from the process table after each batch, so a
                // change made to the process row ends the loop at the next check.
                DataTable processTable = GetProcessTable();
                importFinished = Convert.ToBoolean(processTable.Rows[0][StringLookup.wk(996498445)]);
                downloadFinished = Convert.ToBoolean(processTable.Rows[0][StringLookup.wk(996498486)]);

                // An empty batch waits 10 seconds before polling again, so while no files arrive
                // the download state is checked about every 10 seconds. A non-empty batch polls
                // again straight away.
                if (pending == 0)
                {
                    Thread.Sleep(10000);
                }
            }
        }
        catch (Exception ex)
        {
            // Any exception that escapes the per-file handling lands here, including the hand-off
            // marker, and is formatted and escaped into errorMessage.
            errorMessage = DBTools.sqlEscape(string.Format(StringLookup.wk(996499013), ex.Message));
        }
        finally
        {
            // Unless errorMessage contains the marker, the import process row is updated with
            // errorMessage, and a non-empty message is also added to the process messages.
            if (!errorMessage.Contains(newProcessMarker))
            {
                UpdateImportProcess(processId, (int)type, errorMessage);
                if (!string.IsNullOrEmpty(errorMessage))
                {
                    DAL.AddMssgToProcess(processId, errorMessage);
                }
            }
        }
    }
}

/*
 * Imports a folder of CFDI invoice XML files (version 3.3 and older) into the accounting books, in
 * batches of up to 2000 files. For each batch it prepares one CLS_SATProcess_DAL with book ids,
 * schemas, a fresh BooksList and counters reset to zero. It then parses each file, builds rows in
 * memory for the master, voucher, tax, payment and related books, and adds one log row per file.
 * When a file fails, the rows it added are removed and the file is moved to a Bitacoras folder.
 * Each batch's rows are inserted in one call, every UUID's outcome is recorded through UpsertRow,
 * and the catalog importer runs once after the last batch.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Data;

using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;

using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;

using LORVAVEX.PROCNASA.BackgroundTask;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv3_3 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

internal sealed partial class CfdiImporter
{
    /// <summary>
    /// Column names copied from each payroll header row into a new Recibo row. A name missing from
    /// the source table gets DBNull instead of throwing. The literal entries numOperacion,
    /// fechaPago, subTotal and total are also read by name further down, so renaming one of them
    /// here alone does not change those reads.
    /// </summary>
    private static readonly string[] ReciboSourceColumns =
    {
        StringLookup.wk(996471647), StringLookup.wk(996471627), StringLookup.wk(996471671), StringLookup.wk(996471648),
        StringLookup.wk(996471563), StringLookup.wk(996471605), StringLookup.wk(996474079), StringLookup.wk(996441907),
        StringLookup.wk(996474056), StringLookup.wk(996474097), StringLookup.wk(996473990), StringLookup.wk(996468165),
        StringLookup.wk(996474035), StringLookup.wk(996473951), StringLookup.wk(996473929), StringLookup.wk(996473973),
        StringLookup.wk(996442046), StringLookup.wk(996473952), StringLookup.wk(996473867), StringLookup.wk(996473897),
        StringLookup.wk(996474321), StringLookup.wk(996474364), StringLookup.wk(996474340), StringLookup.wk(996474254),
        StringLookup.wk(996441997), StringLookup.wk(996474300), StringLookup.wk(996474278), StringLookup.wk(996474201),
        StringLookup.wk(996474239), StringLookup.wk(996474214), StringLookup.wk(996474130), StringLookup.wk(996474173),
        "numOperacion", StringLookup.wk(996474579), StringLookup.wk(996474565), StringLookup.wk(996474601),
        StringLookup.wk(996474516), StringLookup.wk(996474496), StringLookup.wk(996474541), StringLookup.wk(996429512),
        StringLookup.wk(996474458), StringLookup.wk(996474439), StringLookup.wk(996474487), StringLookup.wk(996474472),
        StringLookup.wk(996474386), StringLookup.wk(996474372), StringLookup.wk(996474418), StringLookup.wk(996474401),
        StringLookup.wk(996474827), StringLookup.wk(996474876), StringLookup.wk(996474861), StringLookup.wk(996474782),
        StringLookup.wk(996474767), StringLookup.wk(996474807), StringLookup.wk(996474787), StringLookup.wk(996474700),
        "fechaPago", StringLookup.wk(996474655), StringLookup.wk(996474624), StringLookup.wk(996474662),
        StringLookup.wk(996473038), StringLookup.wk(996473080), StringLookup.wk(996473010), StringLookup.wk(996472926),
        "subTotal", StringLookup.wk(996472907), StringLookup.wk(996472946), "total",
        StringLookup.wk(996472860), StringLookup.wk(996472892), StringLookup.wk(996472864), StringLookup.wk(996473288),
        StringLookup.wk(996473332), StringLookup.wk(996473235), StringLookup.wk(996473275), StringLookup.wk(996473252),
        StringLookup.wk(996473168), StringLookup.wk(996473207), StringLookup.wk(996473119), StringLookup.wk(996473089),
        StringLookup.wk(996473125), StringLookup.wk(996473544), StringLookup.wk(996473580), StringLookup.wk(996473483),
        StringLookup.wk(996473523), StringLookup.wk(996473430), StringLookup.wk(996473470), StringLookup.wk(996473440),
        StringLookup.wk(996473344), StringLookup.wk(996473384), StringLookup.wk(996473803), StringLookup.wk(996473835),
        StringLookup.wk(996473741), StringLookup.wk(996473773), StringLookup.wk(996473684), StringLookup.wk(996473715),
        StringLookup.wk(996473618), StringLookup.wk(996473656), StringLookup.wk(996459731), StringLookup.wk(996459769)
    };

    /// <summary>
    /// Reports failure only through its return value. It returns an empty string when every batch
    /// completes, or the message of an exception that escapes the per-file handling, such as a
    /// failing schema or book lookup or a batch insert call that throws. Per-file errors never
    /// reach the outer catch; they go to UpsertRow and the log book instead.
    /// </summary>
    private string ImportRequestBulk()
    {
        string retMsg;

        try
        {
            // The license serial decides whether the AddendaMISATIX book takes part. Only when the
            // serial contains "P" is that book's schema loaded, its book id read, its counter
            // reset and its dataset added to BooksList. All four isMisatixClient checks below must
            // stay in agreement, or a null schema or an unset id would be used.
            bool isMisatixClient = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial.Contains("P");

            #region llenar IDs Libros

            // These three holders live across files and batches. infoNumOrden is passed back into
            // ExtractNumOrden and replaced by its result. infoValesDeDespensa is replaced on every
            // parsed file. infoEstadoDeCuentaCombustible is only replaced when the fuel-statement
            // setting is on; otherwise every file passes this initial instance to
            // BuildDataSATBooks.
            CLS_AddendaNumOrden_Info infoNumOrden = new CLS_AddendaNumOrden_Info();
            CLS_ValesDeDespensa_Info infoValesDeDespensa = new CLS_ValesDeDespensa_Info();
            CLS_EstadoDeCuentaCombustibleInfo infoEstadoDeCuentaCombustible = new CLS_EstadoDeCuentaCombustibleInfo();

            SetStepMessage("Cargando tablas de libros...");

            // One DAL instance carries the state for the whole run. The book ids and table names
            // are set once below. BooksList and the Id counters are rebuilt and reset at the start
            // of each batch.
            CLS_SATProcess_DAL sATProcess_DAL = new CLS_SATProcess_DAL();
            sATProcess_DAL.IsMISATIX = isMisatixClient;

            CLS_BitacoraInfo gBitacoraInfo_temp = new CLS_BitacoraInfo();
            CLS_gMaestraInfo gMaestraInfo_temp = new CLS_gMaestraInfo();
            CLS_gMaestraSAT_BAL gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            gMaestraSAT_BAL.SetIsMisatix(isMisatixClient);
            new CLS_gMaestraSAT_DAL();
            CLS_CompaniaBAL eBookCompaniaBAL = new CLS_CompaniaBAL();
            // Company info is read once and shared by the XML reader built for each file and by
            // the catalog importer.
            CLS_CompaniaInfo eBookCompaniaInfo = eBookCompaniaBAL.GetCompaniaInfo();

            // Configuration is read here for setup and read again at the start of every batch. A
            // setting changed during a long import therefore takes effect from the next batch of
            // up to 2000 files.
            generalConfig = generalConfigBal.GetGeneralConfigInfo();
            List<CLS_AgrupacionesInfo> listAgrupaciones = new CLS_AgrupacionesSAT_BAL().GetAgreupacionesDefault();
            List<CLS_CompConInfo> listCompañias = new CLS_ComConBAL().GetEntityObjects();

            // Schemas are fetched once per run and reused by every batch. Comprobante and
            // ValesDeDespensa each need a second schema for their detail table, fetched with a
            // different second argument.
            DataTable eBookMaestraSchema = gMaestraSAT_BAL.GetTableSchema("Maestra", StringLookup.wk(996436818));
            DataTable eBookComprobanteSchema = gMaestraSAT_BAL.GetTableSchema("Comprobante", StringLookup.wk(996436818));
            DataTable eBookComprobanteSchemaDET = gMaestraSAT_BAL.GetTableSchema("Comprobante", StringLookup.wk(996459588));
            DataTable eBookImpuestoTrasSchema = gMaestraSAT_BAL.GetTableSchema("ImpuestoTraslado", StringLookup.wk(996436818));
            DataTable eBookImpuestoRetSchema = gMaestraSAT_BAL.GetTableSchema("ImpuestoRetenido", StringLookup.wk(996436818));
            DataTable eBookPagoSchema = gMaestraSAT_BAL.GetTableSchema("Pago", StringLookup.wk(996436818));
            DataTable eBookPagoDoctoSchema = gMaestraSAT_BAL.GetTableSchema("PagoDocto", StringLookup.wk(996436818));
            DataTable eBookPagoImpuestoSchema = gMaestraSAT_BAL.GetTableSchema("PagoImpuesto", StringLookup.wk(996436818));
            DataTable eBookPagoTrasSchema = gMaestraSAT_BAL.GetTableSchema("PagoTraslados", StringLookup.wk(996436818));
            DataTable eBookPagoRetSchema = gMaestraSAT_BAL.GetTableSchema("PagoRetenciones", StringLookup.wk(996436818));
            DataTable eBookBitacoraSchema = gMaestraSAT_BAL.GetTableSchema("BitacoraImportacion", StringLookup.wk(996436818));
            // This table is also the target for Recibo rows. The payroll branch further down adds
            // rows straight into eBookReciboSchema, and the same table is passed to CreateSatBooks
            // for the Recibo book of each batch.
            DataTable eBookReciboSchema = gMaestraSAT_BAL.GetTableSchema("Recibo", StringLookup.wk(996436818));
            DataTable eBookComercioExteriorSATSchema = gMaestraSAT_BAL.GetTableSchema("ComercioExterior", StringLookup.wk(996436818));
            DataTable eBookComercioExteriorMercanciaSATSchema = gMaestraSAT_BAL.GetTableSchema("ComercioExteriorMercancia", StringLookup.wk(996436818));
            DataTable eBookMercanciaDescripcionEspecificaSATSchema = gMaestraSAT_BAL.GetTableSchema("MercanciaDescripcionEspecifica", StringLookup.wk(996436818));
            DataTable eBookImpuestoProductoSchema = gMaestraSAT_BAL.GetTableSchema("ImpuestoProducto", StringLookup.wk(996436818));
            // Stays null unless the serial contains "P". It is only read inside the matching
            // isMisatixClient check at the BooksList step.
            DataTable eBooknumOrdenSchema = null;

            if (isMisatixClient)
            {
                eBooknumOrdenSchema = gMaestraSAT_BAL.GetTableSchema("AddendaMISATIX", StringLookup.wk(996436818));
            }
            DataTable eBookValeDespensaSchema = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensa", StringLookup.wk(996436818));
            DataTable eBookValeDespensaDETSchema = gMaestraSAT_BAL.GetTableSchema("ValesDeDespensa", StringLookup.wk(996459588));
            DataTable eBookEstadoDeCuentaCombustibleSchema = gMaestraSAT_BAL.GetTableSchema("EstadoDeCuentaCombustible", StringLookup.wk(996436818));

            // A second progress message marks the start of the book lookups below.
            SetStepMessage(StringLookup.wk(996486490));

            CLS_Book bookBAL = new CLS_Book();
            CLS_BookInfo bookInfo = new CLS_BookInfo();

            // Each GetBook call gives the DAL a book's id and table name. The DAL needs these
            // before BuildDataSATBooks, GetIdMaestra and InsertBooksSAT run. bookInfo is reused
            // for every lookup, so each group of assignments must stay directly after its own
            // GetBook call.
            bookInfo = bookBAL.GetBook("Maestra");
            sATProcess_DAL.Cve_Maestra = bookInfo.Id;
            sATProcess_DAL.MaestraTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("Comprobante");
            sATProcess_DAL.Cve_Comprobante = bookInfo.Id;
            sATProcess_DAL.ComprobanteTableName = bookInfo.HeaderTableName;
            // Comprobante is one of the two books whose detail table name is passed to the DAL.
            // Its detail rows are copied further down when a payroll receipt is split into several
            // documents.
            sATProcess_DAL.ComprobanteDETTableName = bookInfo.DetailTableName;

            bookInfo = bookBAL.GetBook("ImpuestoTraslado");
            sATProcess_DAL.Cve_ImpuestoTras = bookInfo.Id;
            sATProcess_DAL.ImpuestoTrasTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("ImpuestoRetenido");
            sATProcess_DAL.Cve_ImpuestoRet = bookInfo.Id;
            sATProcess_DAL.ImpuestoRetTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("Pago");
            sATProcess_DAL.Cve_Pago = bookInfo.Id;
            sATProcess_DAL.PagoTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("PagoDocto");
            sATProcess_DAL.Cve_PagoDocto = bookInfo.Id;
            sATProcess_DAL.PagoDoctoTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("PagoImpuesto");
            sATProcess_DAL.Cve_PagoImpuesto = bookInfo.Id;
            sATProcess_DAL.PagoImpuestoTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("PagoTraslados");
            sATProcess_DAL.Cve_PagoTras = bookInfo.Id;
            sATProcess_DAL.PagoTrasTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("PagoRetenciones");
            sATProcess_DAL.Cve_PagoRet = bookInfo.Id;
            sATProcess_DAL.PagoRetTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("Recibo");
            sATProcess_DAL.Cve_Recibo = bookInfo.Id;
            sATProcess_DAL.ReciboTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("BitacoraImportacion");
            sATProcess_DAL.Cve_Bitacora = bookInfo.Id;
            sATProcess_DAL.BitacoraTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("ComercioExterior");
            sATProcess_DAL.Cve_ComercioExteriorSAT = bookInfo.Id;
            sATProcess_DAL.ComercioExteriorSATTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("ComercioExteriorMercancia");
            sATProcess_DAL.Cve_ComercioExteriorMercanciaSAT = bookInfo.Id;
            sATProcess_DAL.ComercioExteriorMercanciaSATTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("MercanciaDescripcionEspecifica");
            sATProcess_DAL.Cve_MercanciaDescripcionEspecificaSAT = bookInfo.Id;
            sATProcess_DAL.MercanciaDescripcionEspecificaSATTableName = bookInfo.HeaderTableName;

            bookInfo = bookBAL.GetBook("ImpuestoProducto");
            sATProcess_DAL.Cve_ImpuestoProducto = bookInfo.Id;
            sATProcess_DAL.ImpuestoProductoTableName = bookInfo.HeaderTableName;

            if (isMisatixClient)
            {
                bookInfo = bookBAL.GetBook("AddendaMISATIX");
                sATProcess_DAL.Cve_numOrden = bookInfo.Id;
                sATProcess_DAL.numOrdenTableName = bookInfo.HeaderTableName;
            }
            bookInfo = bookBAL.GetBook("ValesDeDespensa");
            sATProcess_DAL.Cve_ValesDeDespensa = bookInfo.Id;
            sATProcess_DAL.ValesDeDespensaTableName = bookInfo.HeaderTableName;

            // The ValesDeDespensa detail book gets the same id as its header book, paired with the
            // detail table name from the same lookup.
            sATProcess_DAL.Cve_ValesDeDespensaDET = bookInfo.Id;
            sATProcess_DAL.ValesDeDespensaTableNameDET = bookInfo.DetailTableName;

            bookInfo = bookBAL.GetBook("EstadoDeCuentaCombustible");
            sATProcess_DAL.Cve_EstadoDeCuentaCombustible = bookInfo.Id;
            sATProcess_DAL.EstadoDeCuentaCombustibleTableName = bookInfo.HeaderTableName;
            #endregion llenar IDs Libros

            // The import flags are copied into fields here and again into utilImport. The local
            // keepFiles decides, in the finally block, whether successful and duplicate files are
            // deleted or left in place.
            importClient = GetRequestInfo().ImportClients;
            importSupplier = GetRequestInfo().ImportSuppliers;
            importEmployee = GetRequestInfo().ImportEmployes;
            importProduct = GetRequestInfo().ImportProducts;
            importSupplierProduct = GetRequestInfo().ImportSuplierProduct;
            importEmployeeConcept = GetRequestInfo().ImportEmployesProduct;
            bool keepFiles = GetRequestInfo().KeepFiles;

            #region llenar DAL, BAL

            // utilImport collects catalog data from every parsed file across all batches. It
            // writes that data only once, at ImportData after the last batch.
            utilImport = new CLS_UtilImport()
            {
                CallBack = new CLS_BackgroundCallBack(),
                CompanyInfo = eBookCompaniaInfo,
                ImportClient = GetRequestInfo().ImportClients,
                ImportProduct = GetRequestInfo().ImportProducts,
                ImportSupplier = GetRequestInfo().ImportSuppliers,
                ImportSupplierProduct = GetRequestInfo().ImportSuplierProduct,
                ImportEmployee = GetRequestInfo().ImportEmployes,
                ImportEmployeeConcept = GetRequestInfo().ImportEmployesProduct
            };

            #endregion

            SetStepMessage("Cargando archivos a procesar...");

            // The folder is listed twice, once to count and once to group. The count sets both the
            // closing point of the last batch and the progress step.
            DirectoryInfo directoryContentFiles = new DirectoryInfo(GetXmlFolder());
            int XMLCount = directoryContentFiles.GetFiles("*.xml").Count();

            List<List<string>> ListaDeListas = new List<List<string>>();
            List<string> ListFilePath = new List<string> { };
            // Paquete counts files in the open batch and Contador counts files overall. A batch
            // closes at 2000 files or at the last file, so 4500 files give batches of 2000, 2000
            // and 500. An empty folder gives no batch, and the loop below never runs.
            int Paquete = 0;
            int Contador = 0;
            foreach (FileInfo fileSAT_temp in directoryContentFiles.GetFiles("*.xml"))
            {
                ListFilePath.Add(fileSAT_temp.FullName);
                Contador++;
                Paquete++;

                if (Paquete == 2000 || Contador == XMLCount)
                {
                    ListaDeListas.Add(ListFilePath);
                    ListFilePath = new List<string>();
                    Paquete = 0;
                }
            }

            #region inicializar variables
            // Each file advances progress by an equal share of 100, so 400 files give a step of
            // 0.25. The guard keeps an empty folder from dividing by zero.
            progressStep = 100.0 / (XMLCount > 0 ? XMLCount : 1);
            reportedProgress = GetProgress();
            #endregion

            // Holds the UUIDs of files whose rows were built without error in the current batch.
            // Only these UUIDs are confirmed or failed after the batch insert.
            List<string> lst_Concatenados = new List<string>();

            List<string> List_Errores = new List<string>();

            #region load XML
            // Each batch is built, inserted and logged on its own. A failed insert affects only
            // that batch's files; earlier batches stay written.
            foreach (List<string> list_string in ListaDeListas)
            {
                // Called at the start of every batch, before the books for that batch are created.
                InitializeBookDatasets(gMaestraSAT_BAL);

                lst_Concatenados = new List<string>();
                List_Errores = new List<string>();

                SetStepMessage("Cargando BookDataSets...");

                // A new BooksList is built for each batch. rowsBefore snapshots row counts by
                // position in this list to roll back a failed file, while later code finds books
                // by BookName. The list must not be reordered or changed while the files of a
                // batch are processed.
                sATProcess_DAL.BooksList = new List<CLS_SATProcess_DAL.SATBooks>();
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookMaestraSchema, "Maestra"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookComprobanteSchema, "Comprobante"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookComprobanteSchemaDET, StringLookup.wk(996459613)));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookImpuestoTrasSchema, "ImpuestoTraslado"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookImpuestoRetSchema, "ImpuestoRetenido"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookPagoSchema, StringLookup.wk(996498897)));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookPagoDoctoSchema, StringLookup.wk(996498933)));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookPagoImpuestoSchema, StringLookup.wk(996498829)));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookPagoTrasSchema, StringLookup.wk(996498860)));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookPagoRetSchema, StringLookup.wk(996498764)));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookReciboSchema, "Recibo"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookBitacoraSchema, "BitacoraImportacion"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookComercioExteriorSATSchema, "ComercioExterior"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookComercioExteriorMercanciaSATSchema, "ComercioExteriorMercancia"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookMercanciaDescripcionEspecificaSATSchema, "MercanciaDescripcionEspecifica"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookImpuestoProductoSchema, "ImpuestoProducto"));
                if (isMisatixClient)
                {
                    sATProcess_DAL.BooksList.Add(CreateSatBooks(eBooknumOrdenSchema, "AddendaMISATIX"));
                }
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookValeDespensaSchema, "ValesDeDespensa"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookValeDespensaDETSchema, "ValesDeDespensaDET"));
                sATProcess_DAL.BooksList.Add(CreateSatBooks(eBookEstadoDeCuentaCombustibleSchema, "EstadoDeCuentaCombustible"));

                // Counters restart at zero with each batch. The code treats IdMaestra - 1 and
                // IdComprobante - 1 as the row indexes of the newest rows in those books, so these
                // counters and the fresh tables must start together.
                sATProcess_DAL.IdMaestra = 0;
                sATProcess_DAL.IdComprobante = 0;
                sATProcess_DAL.IdImpuestoTras = 0;
                sATProcess_DAL.IdImpuestoRet = 0;
                sATProcess_DAL.IdPago = 0;
                sATProcess_DAL.IdPagoDocto = 0;
                sATProcess_DAL.IdPagoImpuesto = 0;
                sATProcess_DAL.IdPagoRet = 0;
                sATProcess_DAL.IdPagoTras = 0;
                sATProcess_DAL.IdRecibo = 0;
                sATProcess_DAL.IdBitacora = 0;
                sATProcess_DAL.IdComercioExteriorSAT = 0;
                sATProcess_DAL.IdComercioExteriorMercanciaSAT = 0;
                sATProcess_DAL.IdMercanciaDescripcionEspecificaSAT = 0;
                sATProcess_DAL.IdImpuestoProducto = 0;
                if (isMisatixClient)
                {
                    sATProcess_DAL.IdnumOrden = 0;
                }

                sATProcess_DAL.IdValesDeDespensa = 0;
                sATProcess_DAL.IdValesDeDespensaDET = 0;
                sATProcess_DAL.IdEstadoDeCuentaCombustible = 0;

                lst_Concatenados = new List<string>();
                List_Errores = new List<string>();

                SetStepMessage("Recargando configuración...");
                // This reload is the per-batch configuration refresh. Every file of the batch is
                // parsed with this generalConfig.
                generalConfig = generalConfigBal.GetGeneralConfigInfo();

                foreach (string v in list_string)
                {
                    int IdMaestra_Temp = 0;
                    // Counted before any check, so a missing or invalid file still advances the
                    // position shown to the user.
                    filesProcessed++;
                    string sMessageError = string.Empty;
                    bool fileValido = true;
                    // Renglones y folios antes del archivo: si falla, se quita lo que alcanzó a agregar
                    int[] rowsBefore = sATProcess_DAL.BooksList.Select(x => x.DataContent.Rows.Count).ToArray();
                    int idMaestraBefore = sATProcess_DAL.IdMaestra, idComprobanteBefore = sATProcess_DAL.IdComprobante;

                    // Every exception raised from here on is caught per file so the batch
                    // continues. This includes the deliberate ones for invalid files, duplicates
                    // and BuildDataSATBooks messages.
                    try
                    {
                        // Takes the text between the last backslash and the last dot, so
                        // C:\xml\ABC.xml gives ABC. This name serves as the UUID for logging until
                        // the parsed UUID replaces it.
                        currentFileName = v.Substring(v.LastIndexOf("\\") + 1, v.LastIndexOf(".") - v.LastIndexOf("\\") - 1);
                        currentUuid = currentFileName;

                        /* Validar que el archivo exista en la ruta reportada */
                        if (!File.Exists(v)) { fileValido = false; throw new Exception(StringLookup.wk(996496351)); }
                        /* Validación concluida. */
                        SetFileMessage(string.Format(StringLookup.wk(996486901), currentFileName.ToUpper(), filesProcessed, XMLCount));
                        // Progress moves once per file before parsing, so a file that later fails
                        // still counts toward the total.
                        AdvanceProgress();

                        // gMaestraInfo_temp is reset to null for each file. The finally block can
                        // then tell a file that never got past IsValid from one that was read.
                        gBitacoraInfo_temp = new CLS_BitacoraInfo();
                        gMaestraInfo_temp = null;

                        // A new reader is created for each file. The tax, payment and
                        // foreign-trade lists read from it after parsing all come from this
                        // instance.
                        CLS_IoXML_BAL CLS_IoXML_BAL = new CLS_IoXML_BAL { FacturakInfo = eBookCompaniaInfo, GralConfig = generalConfig, AgrupacionesList = listAgrupaciones, CompanyList = listCompañias };

                        // A file that fails IsValid ends at the throw in the else branch.
                        // fileValido stays true, so the finally block moves the file into the
                        // Bitacoras folder and records its error.
                        if (CLS_IoXML_BAL.IsValid(v))
                        {
                            gMaestraInfo_temp = new CLS_gMaestraInfo();
                            gMaestraInfo_temp.XML = CLS_IoXML_BAL.ReadTextFile(v, null);
                            // The voucher object is first created from the raw text alone, then
                            // passed to the version-specific builder below, which returns the
                            // object that is used afterwards.
                            CLS_gComprobanteInfo gComprobanteInfo_temp = CLS_IoXML_BAL.CreategComprobanteObject(null, gMaestraInfo_temp, 0);

                            cfdv3_3.Comprobante Version33 = new cfdv3_3.Comprobante();
                            cfdv3_2.Comprobante Version32 = new cfdv3_2.Comprobante();

                            // Only an exact "3.3" takes the 3.3 path. Any other value is read with
                            // the 3.2 bindings.
                            string xmlversion = gMaestraSAT_BAL.GetVersionComprobante(gMaestraInfo_temp.XML);

                            if (xmlversion == "3.3")
                            {
                                Version33 = cfdv3_3.Comprobante.LoadFromFile(v);
                                // Both branches fill the master info from the typed binding, apply
                                // local taxes and fill the voucher object. They then replace
                                // currentUuid with the parsed UUID, so from here on errors and
                                // logs refer to the UUID instead of the file name.
                                gMaestraInfo_temp = CLS_IoXML_BAL.GetXMLInfo3_3(gMaestraInfo_temp, Version33, gBitacoraInfo_temp);

                                /*Retenciones y Traslados Locales*/
                                CLS_IoXML_BAL.SetRetencionesLocales33(Version33);
                                CLS_IoXML_BAL.SetImpuestoISH(ref gMaestraInfo_temp, Version33);
                                CLS_IoXML_BAL.SetTrasladosLocales33(Version33);
                                gComprobanteInfo_temp = CLS_IoXML_BAL.CreategComprobanteObject3_3(gComprobanteInfo_temp, Version33, v);

                                currentUuid = gMaestraInfo_temp.uuid;

                                if (isMisatixClient)
                                {
                                    infoNumOrden = ExtractNumOrden(gMaestraInfo_temp, infoNumOrden);
                                }

                                // ParseVoucher runs for every file. The fuel statement is only
                                // parsed when the configuration enables it.
                                infoValesDeDespensa = ParseVoucher(gMaestraInfo_temp);
                                if (generalConfig.EstadoDeCuentaCombustible)
                                {
                                    infoEstadoDeCuentaCombustible = ParseFuelStatement(gMaestraInfo_temp);
                                    if (infoEstadoDeCuentaCombustible == null)
                                    {
                                        // A null result raises the flag on the DAL, and the null
                                        // itself is still passed to BuildDataSATBooks.
                                        sATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                    }
                                }
                            }
                            else /*3.2 o 2.2*/
                            {
                                Version32 = cfdv3_2.Comprobante.LoadFromFile(v);
                                gMaestraInfo_temp = CLS_IoXML_BAL.GetXMLInfo(gMaestraInfo_temp, Version32, gBitacoraInfo_temp);

                                /*Impuestos ISH y Traslados Locales*/
                                CLS_IoXML_BAL.SetImpuestoISH(ref gMaestraInfo_temp, Version32);
                                CLS_IoXML_BAL.SetTrasladosLocales32(Version32);
                                gComprobanteInfo_temp = CLS_IoXML_BAL.CreategComprobanteObject(gComprobanteInfo_temp, Version32, v);

                                currentUuid = gMaestraInfo_temp.uuid;
                                if (isMisatixClient)
                                {
                                    infoNumOrden = ExtractNumOrden(gMaestraInfo_temp, infoNumOrden);
                                }

                                infoValesDeDespensa = ParseVoucher(gMaestraInfo_temp);
                                if (generalConfig.EstadoDeCuentaCombustible)
                                {
                                    infoEstadoDeCuentaCombustible = ParseFuelStatement(gMaestraInfo_temp);
                                    if (infoEstadoDeCuentaCombustible == null)
                                    {
                                        sATProcess_DAL.IsNullEstadoDeCuentaCombustible = true;
                                    }
                                }
                            }

                            // Runs before the duplicate check, so it also sees documents that are
                            // rejected on the next lines.
                            AddInvoiceRow(gMaestraInfo_temp);

                            // A positive id means the UUID is already in the stored Maestra book.
                            // The finally block matches the exact text of this exception and
                            // treats it as a non-error: the file is deleted unless keepFiles is
                            // set, and the UUID is recorded with true through UpsertRow.
                            IdMaestra_Temp = sATProcess_DAL.GetIdMaestra(currentUuid);

                            if (IdMaestra_Temp > 0)
                            {
                                throw new Exception("El UUID ya fue procesado previamente.");
                            }

                            List<CLS_ImpuestosTrasladosInfo> listImpuestosTrasladosInfo = CLS_IoXML_BAL.GetImpuestosTrasladados();
                            List<CLS_ImpuestosRetencionesInfo> listImpuestosRetencionesInfo = CLS_IoXML_BAL.GetImpuestosRetenidos();
                            List<CLS_PagoSATInfo> listInfoPago = CLS_IoXML_BAL.GetPagos();
                            List<CLS_ComercioExteriorSATInfo> listComercioExteriorSAT = CLS_IoXML_BAL.GetComercioExteriorList();

                            // With no payment nodes, the whole document goes through
                            // BuildDataSATBooks once. A non-empty result string is turned into an
                            // exception, so the rows the file has already added are rolled back.
                            if (listInfoPago.Count == 0)
                            {
                                string result = sATProcess_DAL.BuildDataSATBooks(gMaestraInfo_temp, gComprobanteInfo_temp, listImpuestosTrasladosInfo,
                                                                                         listImpuestosRetencionesInfo, listInfoPago,
                                                                                         listComercioExteriorSAT,
                                                                                         infoNumOrden, infoValesDeDespensa, infoEstadoDeCuentaCombustible);

                                if (!string.IsNullOrEmpty(result))
                                {
                                    throw new Exception(result);
                                }
                            }
                            else
                            {
                                //Process pago

                                string UUIDMaestra = gMaestraInfo_temp.uuid;
                                // Each payment is built as its own document with a one-element
                                // list. The first payment keeps the UUID, and later ones get a
                                // suffix: UUID ABC with three payments yields ABC, ABC_1 and
                                // ABC_2. The suffix is written into gMaestraInfo_temp, so after
                                // the loop it holds the last suffixed UUID, which the receipt
                                // branch and the log row then use. currentUuid keeps the
                                // unsuffixed value.
                                for (int k = 0; k < listInfoPago.Count; k++)
                                {
                                    List<CLS_PagoSATInfo> list_temp = new List<CLS_PagoSATInfo>();
                                    list_temp.Add(listInfoPago[k]);

                                    if (k > 0)
                                    {
                                        gMaestraInfo_temp.uuid = String.Format("{0}_{1}", UUIDMaestra, k.ToString());
                                        gComprobanteInfo_temp.UUID = String.Format("{0}_{1}", UUIDMaestra, k.ToString());
                                    }

                                    string result = sATProcess_DAL.BuildDataSATBooks(gMaestraInfo_temp, gComprobanteInfo_temp, listImpuestosTrasladosInfo,
                                                                                             listImpuestosRetencionesInfo, list_temp,
                                                                                             listComercioExteriorSAT,
                                                                                             infoNumOrden, infoValesDeDespensa, infoEstadoDeCuentaCombustible);

                                    if (!string.IsNullOrEmpty(result))
                                    {
                                        throw new Exception(result);
                                    }
                                }//fin del for
                            }

                            // Only documents whose Origen is RECEIVED go through the
                            // payroll-receipt step.
                            if (gMaestraInfo_temp.Origen == "RECEIVED")
                            {
                                CLS_ReciboSAT_BAL CLS_ReciboSAT_BAL = new CLS_ReciboSAT_BAL();

                                #region Variables Generales
                                // The receipt reader takes a 3.2 Comprobante. A 3.3 document is
                                // copied field by field into one below, while an older document is
                                // passed as it was loaded.
                                cfdv3_2.Comprobante cfdv3_2ComprobanteRecibosXML_temp = new cfdv3_2.Comprobante();
                                #endregion

                                if (xmlversion == "3.3")
                                {
                                    //llenar el recibo a partir de los bindings de v3.3
                                    cfdv3_2ComprobanteRecibosXML_temp.Complemento = new cfdv3_2.ComprobanteComplemento();
                                    // Only the complement nodes, emitter, receiver, series, folio,
                                    // currency, payment fields, totals and concept lines are
                                    // copied. The receiver address gets empty strings rather than
                                    // nulls.
                                    cfdv3_2ComprobanteRecibosXML_temp.Complemento.Any = Version33.Complemento.Any;

                                    cfdv3_2ComprobanteRecibosXML_temp.Emisor = new cfdv3_2.ComprobanteEmisor();
                                    cfdv3_2ComprobanteRecibosXML_temp.Emisor.rfc = Version33.Emisor.Rfc;
                                    cfdv3_2ComprobanteRecibosXML_temp.Emisor.nombre = Version33.Emisor.Nombre;

                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor = new cfdv3_2.ComprobanteReceptor();
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.rfc = Version33.Receptor.Rfc;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.nombre = Version33.Receptor.Nombre;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio = new cfdv3_2.t_Ubicacion();
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.calle = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.noExterior = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.noInterior = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.referencia = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.colonia = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.localidad = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.municipio = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.estado = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.pais = string.Empty;
                                    cfdv3_2ComprobanteRecibosXML_temp.Receptor.Domicilio.codigoPostal = string.Empty;

                                    cfdv3_2ComprobanteRecibosXML_temp.serie = Version33.Serie;
                                    cfdv3_2ComprobanteRecibosXML_temp.folio = Version33.Folio;
                                    cfdv3_2ComprobanteRecibosXML_temp.Moneda = Version33.Moneda;
                                    // TipoCambio is text in the 3.2 binding, so the 3.3 value is
                                    // converted with ToString.
                                    cfdv3_2ComprobanteRecibosXML_temp.TipoCambio = Version33.TipoCambio.ToString();

                                    cfdv3_2ComprobanteRecibosXML_temp.metodoDePago = Version33.MetodoPago;
                                    cfdv3_2ComprobanteRecibosXML_temp.condicionesDePago = Version33.CondicionesDePago;
                                    cfdv3_2ComprobanteRecibosXML_temp.formaDePago = Version33.FormaPago;

                                    cfdv3_2ComprobanteRecibosXML_temp.subTotal = Version33.SubTotal;
                                    cfdv3_2ComprobanteRecibosXML_temp.total = Version33.Total;

                                    cfdv3_2ComprobanteRecibosXML_temp.Conceptos = new System.Collections.Generic.List<cfdv3_2.ComprobanteConcepto>();
                                    // Each 3.3 concept keeps quantity, description, amount,
                                    // identification and unit value. Its unit key goes into the
                                    // 3.2 unit field.
                                    foreach (var linea in Version33.Conceptos)
                                    {
                                        cfdv3_2.ComprobanteConcepto cfdv3_2ComprobanteConcepto_temp = new cfdv3_2.ComprobanteConcepto();

                                        cfdv3_2ComprobanteConcepto_temp.cantidad = linea.Cantidad;
                                        cfdv3_2ComprobanteConcepto_temp.descripcion = linea.Descripcion;
                                        cfdv3_2ComprobanteConcepto_temp.importe = linea.Importe;
                                        cfdv3_2ComprobanteConcepto_temp.noIdentificacion = linea.NoIdentificacion;
                                        cfdv3_2ComprobanteConcepto_temp.unidad = linea.ClaveUnidad;
                                        cfdv3_2ComprobanteConcepto_temp.valorUnitario = linea.ValorUnitario;

                                        cfdv3_2ComprobanteRecibosXML_temp.Conceptos.Add(cfdv3_2ComprobanteConcepto_temp);
                                    }

                                    // Conceptos[0] is read again when the Maestra row is updated.
                                    // With no concept lines, this index throws and the file is
                                    // handled as failed.
                                    cfdv3_2ComprobanteRecibosXML_temp.Conceptos[0].descripcion = Version33.Conceptos[0].Descripcion;

                                }
                                else
                                    cfdv3_2ComprobanteRecibosXML_temp = Version32;
                                #region Llenar RecibosXML

                                List<CLS_BookDataset> dataSETList = new List<CLS_BookDataset>();

                                // ReadXml infers tables from element names, and the code looks for
                                // an Encabezado table with a Tipo column and at least one row. If
                                // any of these is missing, dataSETList stays empty and the Maestra
                                // and Comprobante rows built above are left as they are.
                                DataSet datasetfromxml = new DataSet();
                                datasetfromxml.ReadXml(v);

                                if (datasetfromxml != null &&
                                        datasetfromxml.Tables.Contains("Encabezado") &&
                                        datasetfromxml.Tables["Encabezado"].Rows.Count > 0 &&
                                        datasetfromxml.Tables["Encabezado"].Columns.Contains("Tipo"))
                                {
                                    // Tipo 12 selects the Nomina12 reader and any other value
                                    // selects the other reader. Both receive the file path, the
                                    // 3.2 form and the UUID, which may carry a payment suffix.
                                    if (datasetfromxml.Tables["Encabezado"].Rows[0]["Tipo"].ToString() == "12")
                                    {
                                        dataSETList = CLS_ReciboSAT_BAL.GetNomina12BookDataSet_List(v, cfdv3_2ComprobanteRecibosXML_temp, gMaestraInfo_temp.uuid);
                                    }
                                    else
                                    {
                                        dataSETList = CLS_ReciboSAT_BAL.GetNominaBookDataSet_List(v, cfdv3_2ComprobanteRecibosXML_temp, gMaestraInfo_temp.uuid);
                                    }
                                }

                                if (dataSETList.Count > 0)
                                {
                                    // i numbers the receipt datasets. The first dataset updates
                                    // the rows already built for the document, and each later one
                                    // clones them into new Maestra and Comprobante rows.
                                    int i = 0;
                                    foreach (var dataSETTemp in dataSETList)
                                    {
                                        #region Variables
                                        // Concepto is read from the first header row of the
                                        // dataset, or empty when null.
                                        string Concepto = (dataSETTemp.HeaderTable.Rows[0]["Concepto"] != DBNull.Value) ? dataSETTemp.HeaderTable.Rows[0]["Concepto"].ToString() : string.Empty;
                                        #endregion

                                        if (i > 0)
                                        {
                                            // From the second dataset on, the UUID inside the
                                            // concept text is replaced by a formatted form that
                                            // includes i. The UUID is taken without "-SELLENIX".
                                            Concepto = Concepto.Replace(gMaestraInfo_temp.uuid.Replace("-SELLENIX", string.Empty), string.Format(StringLookup.wk(996499098), gMaestraInfo_temp.uuid.Replace("-SELLENIX", string.Empty), i.ToString()));
                                        }

                                        string dateTemp;
                                        // fechaPago is stored as text in the configured format, or
                                        // as empty text when the source value is null.
                                        if (dataSETTemp.HeaderTable.Rows[0]["fechaPago"] != DBNull.Value)
                                        {
                                            DateTime convertir = Convert.ToDateTime(dataSETTemp.HeaderTable.Rows[0]["fechaPago"]);
                                            dateTemp = convertir.ToString(StringLookup.wk(996439066));
                                        }
                                        else
                                        {
                                            dateTemp = string.Empty;
                                        }

                                        var numOperacionTemp = (dataSETTemp.HeaderTable.Rows[0]["numOperacion"] != DBNull.Value) ? dataSETTemp.HeaderTable.Rows[0]["numOperacion"].ToString() : string.Empty;

                                        // Missing amounts count as 0. Retenciones is total minus
                                        // subtotal, so subTotal 1000 and total 850 give -150. The
                                        // same three values are written to both Maestra and
                                        // Comprobante below.
                                        var subtotalTemp = (dataSETTemp.HeaderTable.Rows[0]["subTotal"] != DBNull.Value) ? Convert.ToDouble(dataSETTemp.HeaderTable.Rows[0]["subTotal"].ToString()) : 0;
                                        var totalTemp = (dataSETTemp.HeaderTable.Rows[0]["total"] != DBNull.Value) ? Convert.ToDouble(dataSETTemp.HeaderTable.Rows[0]["total"].ToString()) : 0;

                                        var Retenciones = totalTemp - subtotalTemp;

                                        // One Recibo row is added for each header row of the
                                        // dataset, and each takes the next IdRecibo.
                                        foreach (DataRow dataRow_temp in dataSETTemp.HeaderTable.Rows)
                                        {
                                            DataRow RecibosXML_Row_temp2 = eBookReciboSchema.NewRow();

                                            //Generales
                                            RecibosXML_Row_temp2[StringLookup.wk(996442011)] = sATProcess_DAL.IdRecibo;
                                            RecibosXML_Row_temp2[StringLookup.wk(996471803)] = sATProcess_DAL.Cve_Recibo;
                                            RecibosXML_Row_temp2[StringLookup.wk(996473060)] = sATProcess_DAL.Cve_Comprobante;
                                            RecibosXML_Row_temp2[StringLookup.wk(996471788)] = DateTime.Now.ToString(StringLookup.wk(996439066));
                                            RecibosXML_Row_temp2[StringLookup.wk(996471709)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
                                            RecibosXML_Row_temp2[StringLookup.wk(996471695)] = 0;
                                            RecibosXML_Row_temp2[StringLookup.wk(996471741)] = 0;
                                            RecibosXML_Row_temp2[StringLookup.wk(996471726)] = 1;
                                            RecibosXML_Row_temp2["Concepto"] = Concepto;
                                            // For the first dataset the receipt points at the
                                            // newest Comprobante row, IdComprobante - 1. For later
                                            // datasets it points at IdComprobante, the id the
                                            // clone made below will receive. With IdComprobante at
                                            // 5, dataset 0 refers to 4 and dataset 1 refers to 5.
                                            RecibosXML_Row_temp2[StringLookup.wk(996472969)] = sATProcess_DAL.IdComprobante - (i != 0 ? 0 : 1);

                                            // Copies every listed column from the source row, with
                                            // DBNull for any the dataset lacks, so payroll formats
                                            // with fewer columns still produce a row.
                                            foreach (string columnName in ReciboSourceColumns)
                                            {
                                                RecibosXML_Row_temp2[columnName] = dataRow_temp.Table.Columns.Contains(columnName) ? dataRow_temp[columnName] : DBNull.Value;
                                            }

                                            // This column is also in ReciboSourceColumns. When its
                                            // copied value is not null, it is rewritten as text in
                                            // the same format used for the other dates.
                                            string dateColumn = StringLookup.wk(996474655);
                                            if (RecibosXML_Row_temp2[dateColumn] != DBNull.Value)
                                                RecibosXML_Row_temp2[dateColumn] = Convert.ToDateTime(dataRow_temp[dateColumn]).ToString(StringLookup.wk(996439066));

                                            eBookReciboSchema.Rows.Add(RecibosXML_Row_temp2);
                                            // IdRecibo numbers Recibo rows across the batch and is
                                            // not tied to a row index the way the Maestra and
                                            // Comprobante counters are.
                                            ++sATProcess_DAL.IdRecibo;
                                        }

                                        if (i > 0)
                                        {
                                            // For later datasets, the newest Maestra row is copied
                                            // and the counter moves past it, so the Maestra edits
                                            // below land on the copy.
                                            sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows.Add(CloneRow(sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent, sATProcess_DAL.IdMaestra - 1));
                                            ++sATProcess_DAL.IdMaestra;

                                            // The newest Comprobante row is copied. Its detail
                                            // lines, selected by cve_Comprobante equal to the
                                            // source id, are copied too, and each copy has a
                                            // column set to the current IdComprobante before it
                                            // increments. With source 4, the copied detail lines
                                            // get 5.
                                            sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows.Add(CloneRow(sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent, sATProcess_DAL.IdComprobante - 1));
                                            foreach (DataRow compdt in sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Select(string.Format("cve_Comprobante = '{0}' ", (sATProcess_DAL.IdComprobante - 1))))
                                            {
                                                DataRow ComprobanteDET_DataRow_temp = sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.NewRow();

                                                foreach (DataColumn dt_column in sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Columns)
                                                {
                                                    ComprobanteDET_DataRow_temp[dt_column.ColumnName] = compdt[dt_column.ColumnName];
                                                }

                                                sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Rows.Add(ComprobanteDET_DataRow_temp);
                                                sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Rows[sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Rows.Count - 1].BeginEdit();
                                                sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Rows[sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Rows.Count - 1][StringLookup.wk(996442011)] = sATProcess_DAL.IdComprobante;
                                                sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Rows[sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.ComprobanteDET).DataContent.Rows.Count - 1].EndEdit();
                                            }
                                            ++sATProcess_DAL.IdComprobante;

                                            // After the increment, the copied Comprobante row at
                                            // index IdComprobante - 1 is linked to the cloned
                                            // Maestra row and given the UUID with the dataset
                                            // number appended, such as ABC_1.
                                            sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1].BeginEdit();
                                            sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1][StringLookup.wk(996426572)] = sATProcess_DAL.IdMaestra - 1;
                                            sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1][StringLookup.wk(996441955)] = string.Format("{0}_{1}", gMaestraInfo_temp.uuid, i.ToString());
                                            sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1].EndEdit();
                                        }

                                        //Update Maestra y Comprobante
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1].BeginEdit();
                                        // Every dataset, first or cloned, writes its concept, the
                                        // first concept description, payment date, operation
                                        // number and amounts into the newest Maestra row.
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1]["Concepto"] = Concepto;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1][StringLookup.wk(996471647)] = cfdv3_2ComprobanteRecibosXML_temp.Conceptos[0].descripcion;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1]["fechaPago"] = dateTemp;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1]["numOperacion"] = numOperacionTemp;

                                        // Only clones get the suffixed UUID, so the first dataset
                                        // keeps the document's UUID.
                                        if (i > 0)
                                            sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1][StringLookup.wk(996441955)] = string.Format("{0}_{1}", gMaestraInfo_temp.uuid, i.ToString());
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1]["subTotal"] = subtotalTemp;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1]["total"] = totalTemp;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1][StringLookup.wk(996441877)] = Retenciones;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Maestra).DataContent.Rows[sATProcess_DAL.IdMaestra - 1].EndEdit();

                                        // The newest Comprobante row gets the same amounts as the
                                        // Maestra row, so both books agree for each dataset.
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1].BeginEdit();
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1]["subTotal"] = subtotalTemp;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1]["total"] = totalTemp;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1][StringLookup.wk(996441877)] = Retenciones;
                                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Comprobante).DataContent.Rows[sATProcess_DAL.IdComprobante - 1].EndEdit();

                                        ++i;
                                    }
                                }
                                #endregion
                            }

                            // Catalog data is collected only for files whose text was read and
                            // only when at least one import flag is set. This happens before the
                            // batch insert, so it is collected even if that insert later fails.
                            if (!string.IsNullOrEmpty(gMaestraInfo_temp.XML))
                            {
                                if (utilImport.ImportClient || utilImport.ImportProduct || utilImport.ImportSupplier || utilImport.ImportSupplierProduct || utilImport.ImportEmployee || utilImport.ImportEmployeeConcept)
                                {
                                    utilImport.ReadXML(gMaestraInfo_temp.XML, 0);
                                }
                            }

                            // Reached only when every step above succeeded. The UUID added is
                            // currentUuid, without any payment suffix.
                            lst_Concatenados.Add(currentUuid);

                        }
                        else
                        {
                            throw new Exception("El archivo XML no es válido");
                        }
                    }
                    catch (System.Exception ex)
                    {
                        // Rows each book gained beyond the snapshot are removed, and the Maestra
                        // and Comprobante counters are restored. The next file then continues
                        // numbering from where this one began.
                        sMessageError = ex.Message;
                        List_Errores.Add(currentUuid);
                        for (int b = 0; b < rowsBefore.Length; b++)
                            while (sATProcess_DAL.BooksList[b].DataContent.Rows.Count > rowsBefore[b]) sATProcess_DAL.BooksList[b].DataContent.Rows.RemoveAt(rowsBefore[b]);
                        sATProcess_DAL.IdMaestra = idMaestraBefore;
                        sATProcess_DAL.IdComprobante = idComprobanteBefore;
                    }
                    finally
                    {
                        // fileValido is false only when the path no longer existed. In that case
                        // nothing is moved or deleted, and the error is recorded with false.
                        if (fileValido)
                        {
                            // Failed files go to a Bitacoras folder whose path is built by
                            // appending to GetXmlFolder. An existing file with the same name there
                            // is deleted first, because File.Move does not overwrite.
                            string dirBitacoras = String.Format("{0}Bitacoras", GetXmlFolder());
                            if (!System.IO.Directory.Exists(dirBitacoras))
                            {
                                System.IO.Directory.CreateDirectory(dirBitacoras);
                            }

                            var fileProcesingXMLMoveTo = System.IO.Path.Combine(dirBitacoras, String.Format("{0}.xml", currentFileName));

                            if (System.IO.File.Exists(fileProcesingXMLMoveTo)) System.IO.File.Delete(fileProcesingXMLMoveTo);

                            // Successes and duplicates are handled alike: the file is deleted
                            // unless keepFiles is set. Any other error moves the file to the
                            // Bitacoras folder.
                            if (String.IsNullOrEmpty(sMessageError) || sMessageError == "El UUID ya fue procesado previamente.")
                            {
                                if (!keepFiles && System.IO.File.Exists(v)) System.IO.File.Delete(v);
                            }
                            else
                            {
                                if (System.IO.File.Exists(v)) System.IO.File.Move(v, fileProcesingXMLMoveTo);
                            }

                            // The move target is added to the message only for real errors.
                            // Duplicates keep the plain message, so the comparison on the next
                            // lines still matches.
                            if (!String.IsNullOrEmpty(sMessageError) && sMessageError != "El UUID ya fue procesado previamente.")
                            {
                                sMessageError = string.Format("[MSG] -  {0} | [FILE MOVED TO] {1}", sMessageError, fileProcesingXMLMoveTo);
                            }
                            // Successful files get no UpsertRow here; they are recorded after the
                            // batch insert.
                            if (!String.IsNullOrEmpty(sMessageError))
                            {
                                UpsertRow(currentUuid, sMessageError, sMessageError == "El UUID ya fue procesado previamente.");
                            }
                        }
                        else
                        {
                            UpsertRow(currentUuid, sMessageError, false);
                        }

                        // Each file gets a log row, valid or not. The log is inserted with the
                        // batch whether the book insert succeeds or fails.
                        DataRow BitacoraDataRow_temp = sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Bitacora).DataContent.NewRow();

                        BitacoraDataRow_temp[StringLookup.wk(996442011)] = sATProcess_DAL.IdBitacora;
                        // The log row's reference depends on the outcome. Success gives IdMaestra
                        // - 1, the newest Maestra row. A duplicate gives the negative of the
                        // stored id, so 57 gives -57. Any other failure gives 0.
                        BitacoraDataRow_temp[StringLookup.wk(996426572)] = (string.IsNullOrEmpty(sMessageError)) ? sATProcess_DAL.IdMaestra - 1 : IdMaestra_Temp > 0 ? (-1 * IdMaestra_Temp) : 0;

                        BitacoraDataRow_temp[StringLookup.wk(996471803)] = sATProcess_DAL.Cve_Bitacora;
                        BitacoraDataRow_temp[StringLookup.wk(996471788)] = DateTime.Now.ToString(StringLookup.wk(996439066));
                        BitacoraDataRow_temp[StringLookup.wk(996471709)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Iniciales;
                        BitacoraDataRow_temp[StringLookup.wk(996471695)] = 0;
                        BitacoraDataRow_temp[StringLookup.wk(996471741)] = 0;
                        BitacoraDataRow_temp[StringLookup.wk(996471726)] = 1;
                        BitacoraDataRow_temp[StringLookup.wk(996426748)] = string.Format("{0}.xml", currentFileName);
                        BitacoraDataRow_temp[StringLookup.wk(996426685)] = DateTime.Now.ToString(StringLookup.wk(996439066));
                        BitacoraDataRow_temp[StringLookup.wk(996426643)] = v;
                        if (gMaestraInfo_temp != null)
                        {
                            // The XML is stored only when the UUID is at most 36 characters, the
                            // length of a standard UUID. A payment-suffixed UUID such as one
                            // ending in _1 gets an empty value.
                            BitacoraDataRow_temp[StringLookup.wk(996426519)] = string.IsNullOrEmpty(gMaestraInfo_temp.XML) ? string.Empty : !string.IsNullOrEmpty(gMaestraInfo_temp.uuid) && gMaestraInfo_temp.uuid.Length > 36 ? string.Empty : gMaestraInfo_temp.XML;
                            BitacoraDataRow_temp[StringLookup.wk(996426616)] = string.IsNullOrEmpty(gMaestraInfo_temp.Origen) ? StringLookup.wk(996421048) : gMaestraInfo_temp.Origen;
                        }
                        else
                        {
                            BitacoraDataRow_temp[StringLookup.wk(996426519)] = string.Empty;
                            BitacoraDataRow_temp[StringLookup.wk(996426616)] = StringLookup.wk(996421048);
                        }
                        BitacoraDataRow_temp[StringLookup.wk(996429017)] = DateTime.Now.ToString(StringLookup.wk(996439066));
                        BitacoraDataRow_temp[StringLookup.wk(996426702)] = LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login;
                        BitacoraDataRow_temp[StringLookup.wk(996426557)] = StringLookup.wk(996421030);
                        BitacoraDataRow_temp[StringLookup.wk(996429040)] = GetRequestInfo().Id;
                        BitacoraDataRow_temp[StringLookup.wk(996426600)] = sMessageError;

                        sATProcess_DAL.BooksList.Find(x => x.BookName == BooksNames.Bitacora).DataContent.Rows.Add(BitacoraDataRow_temp);
                        ++sATProcess_DAL.IdBitacora;
                    }
                }

                #region Insertar Registros - Importar XML
                SetStepMessage("Importando registros...");
                // InsertBooksSAT runs only when at least one file succeeded. An empty result means
                // the insert succeeded.
                string resultInsert = lst_Concatenados.Count > 0 ? sATProcess_DAL.InsertBooksSAT() : string.Empty;
                SetStepMessage(StringLookup.wk(996486826));
                #endregion

                // On success, each successful UUID is confirmed with true; otherwise each gets the
                // insert's error with false. In a batch where every file failed, resultInsert is
                // empty, so the else branch loops over nothing and still inserts the log with the
                // same message as the success branch.
                if (lst_Concatenados.Count > 0 && string.IsNullOrEmpty(resultInsert))
                {
                    foreach (string UUIDTemp in lst_Concatenados)
                    {
                        UpsertRow(UUIDTemp, StringLookup.wk(996439139), true);
                    }
                    sATProcess_DAL.InsertBitacoraSAT(StringLookup.wk(996439139));
                }
                else
                {
                    foreach (string UUIDTemp in lst_Concatenados)
                    {
                        UpsertRow(UUIDTemp, resultInsert, false);
                    }
                    sATProcess_DAL.InsertBitacoraSAT((resultInsert == String.Empty) ? StringLookup.wk(996439139) : resultInsert);
                }
            }
            #endregion load XML

            SetStepMessage(StringLookup.wk(996486734));
            // Writes the catalog data gathered from all batches in one call. It runs only if no
            // exception escaped the batch loop.
            utilImport.ImportData();
            retMsg = string.Empty;
        }
        catch (System.Exception ex)
        {
            // Any exception that reaches this catch ends the import. Batches already inserted stay
            // written, and the catalog import does not run.
            retMsg = ex.Message;
        }
        return retMsg;
    }
}

/*
 * Holds one row of run data: a user, two date pairs, save and import option flags, per-stage
 * finished flags and amounts, cancellation counts, text timing fields, retry counters, a cookie
 * string and a session number. A nested constant class gives the column name for each property,
 * one constant per property. Every member is a private field behind a get/set pair, so no flag,
 * count or date is checked against another, and callers may set them in any order. Unset values
 * read as null for strings, 0 for ints, false for bools and DateTime.MinValue for dates.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess
{
    /// <summary>
    /// No logic lives in the class. Each property reads and writes only its own field, so reading a
    /// value right after setting it returns exactly what was set, with no conversion.
    /// </summary>
    public class CLS_ResultSATProcess_Info
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public CLS_ResultSATProcess_Info()
        {
        }
        /// <summary>
        /// Id.
        /// </summary>
        private int um_doc;
        /// <summary>
        /// Id maps to the NUM_DOC column through FieldNames, while every other property maps to a
        /// column with its own name.
        /// </summary>
        public int Id
        {
            get { return um_doc; }
            set { um_doc = value; }
        }
        /// <summary>
        /// ProcessUser.
        /// </summary>
        private string processUser;
        public string ProcessUser
        {
            get { return processUser; }
            set { processUser = value; }
        }
        /// <summary>
        /// InitialDate.
        /// </summary>
        private DateTime initialDate;
        /// <summary>
        /// InitialDate and FinalDate are independent, and nothing ensures InitialDate is not after
        /// FinalDate. An unassigned one reads as DateTime.MinValue, which compares as earlier than
        /// any date that was actually set.
        /// </summary>
        public DateTime InitialDate
        {
            get { return initialDate; }
            set { initialDate = value; }
        }
        /// <summary>
        /// FinalDate.
        /// </summary>
        private DateTime finalDate;
        public DateTime FinalDate
        {
            get { return finalDate; }
            set { finalDate = value; }
        }
        /// <summary>
        /// SaveInvoice.
        /// </summary>
        private bool saveInvoice;
        /// <summary>
        /// SaveInvoice and SaveReceived are separate switches, so both, either or neither can be
        /// true at once.
        /// </summary>
        public bool SaveInvoice
        {
            get { return saveInvoice; }
            set { saveInvoice = value; }
        }
        /// <summary>
        /// SaveReceived.
        /// </summary>
        private bool saveReceived;
        public bool SaveReceived
        {
            get { return saveReceived; }
            set { saveReceived = value; }
        }
        /// <summary>
        /// Complement.
        /// </summary>
        private string complement;
        /// <summary>
        /// Complement is free text, and no set of allowed values is checked here.
        /// </summary>
        public string Complement
        {
            get { return complement; }
            set { complement = value; }
        }
        /// <summary>
        /// StartOn.
        /// </summary>
        private DateTime startOn;
        /// <summary>
        /// StartOn and EndOn form a second date pair, separate from InitialDate and FinalDate.
        /// Neither pair is derived from the other, and EndOn may be set earlier than StartOn
        /// without error.
        /// </summary>
        public DateTime StartOn
        {
            get { return startOn; }
            set { startOn = value; }
        }
        /// <summary>
        /// EndOn.
        /// </summary>
        private DateTime endOn;
        public DateTime EndOn
        {
            get { return endOn; }
            set { endOn = value; }
        }
        /// <summary>
        /// SearchFinished.
        /// </summary>
        private bool searchFinished;
        /// <summary>
        /// The three finished flags are set independently, so a true ImportFinished does not force
        /// SearchFinished or DownloadFinished to be true. Code reading them must not infer a stage
        /// order from these values alone.
        /// </summary>
        public bool SearchFinished
        {
            get { return searchFinished; }
            set { searchFinished = value; }
        }
        /// <summary>
        /// DownloadFinished.
        /// </summary>
        private bool downloadFinished;
        public bool DownloadFinished
        {
            get { return downloadFinished; }
            set { downloadFinished = value; }
        }
        /// <summary>
        /// ImportFinished.
        /// </summary>
        private bool importFinished;
        public bool ImportFinished
        {
            get { return importFinished; }
            set { importFinished = value; }
        }
        /// <summary>
        /// AmountFind.
        /// </summary>
        private int amountFind;
        /// <summary>
        /// The three amounts are unrelated ints. Nothing keeps AmountImport at or below
        /// AmountDownload or AmountFind, and negative values are accepted; for example, AmountFind
        /// 10, AmountDownload 8 and AmountImport 12 can all be stored together.
        /// </summary>
        public int AmountFind
        {
            get { return amountFind; }
            set { amountFind = value; }
        }
        /// <summary>
        /// AmountDownload.
        /// </summary>
        private int amountDownload;
        public int AmountDownload
        {
            get { return amountDownload; }
            set { amountDownload = value; }
        }
        /// <summary>
        /// AmountImport.
        /// </summary>
        private int amountImport;
        public int AmountImport
        {
            get { return amountImport; }
            set { amountImport = value; }
        }
        /// <summary>
        /// Overwrite.
        /// </summary>
        private bool overwrite;
        /// <summary>
        /// Overwrite is only a stored flag; this class does not act on it.
        /// </summary>
        public bool Overwrite
        {
            get { return overwrite; }
            set { overwrite = value; }
        }
        /// <summary>
        /// ImportClients.
        /// </summary>
        private bool importClients;
        /// <summary>
        /// Each import switch, from ImportClients through ImportEmployesProduct, is its own bool
        /// with no link to the others. A new object therefore has all six switched off until a
        /// caller sets them one by one.
        /// </summary>
        public bool ImportClients
        {
            get { return importClients; }
            set { importClients = value; }
        }
        /// <summary>
        /// ImportSuppliers.
        /// </summary>
        private bool importSuppliers;
        public bool ImportSuppliers
        {
            get { return importSuppliers; }
            set { importSuppliers = value; }
        }
        /// <summary>
        /// ImportProducts.
        /// </summary>
        private bool importProducts;
        public bool ImportProducts
        {
            get { return importProducts; }
            set { importProducts = value; }
        }
        /// <summary>
        /// ImportEmployes.
        /// </summary>
        private bool importEmployes;
        public bool ImportEmployes
        {
            get { return importEmployes; }
            set { importEmployes = value; }
        }
        /// <summary>
        /// ImportSuplierProduct.
        /// </summary>
        private bool importSuplierProduct;
        public bool ImportSuplierProduct
        {
            get { return importSuplierProduct; }
            set { importSuplierProduct = value; }
        }
        /// <summary>
        /// ImportEmployesProduct.
        /// </summary>
        private bool importEmployesProduct;
        public bool ImportEmployesProduct
        {
            get { return importEmployesProduct; }
            set { importEmployesProduct = value; }
        }
        /// <summary>
        /// Cookie.
        /// </summary>
        private string cookie;
        /// <summary>
        /// Cookie is held as an opaque string; this class neither parses nor checks it.
        /// </summary>
        public string Cookie
        {
            get { return cookie; }
            set { cookie = value; }
        }
        /// <summary>
        /// Comments.
        /// </summary>
        private string comments;
        /// <summary>
        /// Comments is free text with no length limit enforced here.
        /// </summary>
        public string Comments
        {
            get { return comments; }
            set { comments = value; }
        }
        /// <summary>
        /// ImportFinished2.
        /// </summary>
        private bool importFinished2;
        /// <summary>
        /// ImportFinished2 is a distinct flag from ImportFinished, so setting one leaves the other
        /// unchanged, and code must read whichever one it means.
        /// </summary>
        public bool ImportFinished2
        {
            get { return importFinished2; }
            set { importFinished2 = value; }
        }
        /// <summary>
        /// CancIssued.
        /// </summary>
        private int cancIssued;
        /// <summary>
        /// CancIssued and CancReceived are counts kept apart from AmountFind and the other amounts.
        /// They are never added into or subtracted from those amounts here.
        /// </summary>
        public int CancIssued
        {
            get { return cancIssued; }
            set { cancIssued = value; }
        }
        /// <summary>
        /// CancReceived.
        /// </summary>
        private int cancReceived;
        public int CancReceived
        {
            get { return cancReceived; }
            set { cancReceived = value; }
        }
        /// <summary>
        /// Duracion.
        /// </summary>
        private string duracion;
        /// <summary>
        /// Duracion is text, not a TimeSpan, and is not computed from StartOn and EndOn. It can
        /// therefore disagree with them unless the caller keeps both in step.
        /// </summary>
        public string Duracion
        {
            get { return duracion; }
            set { duracion = value; }
        }
        /// <summary>
        /// AproxD.
        /// </summary>
        private string aproxD;
        /// <summary>
        /// AproxD, AproxH and AproxM are three separate strings that are never parsed here. Any
        /// numeric use needs a parse by the caller: int.Parse of the text 5 gives 5, while null or
        /// empty text would throw there.
        /// </summary>
        public string AproxD
        {
            get { return aproxD; }
            set { aproxD = value; }
        }
        /// <summary>
        /// AproxH.
        /// </summary>
        private string aproxH;
        public string AproxH
        {
            get { return aproxH; }
            set { aproxH = value; }
        }
        /// <summary>
        /// AproxM.
        /// </summary>
        private string aproxM;
        public string AproxM
        {
            get { return aproxM; }
            set { aproxM = value; }
        }
        /// <summary>
        /// KeepFiles.
        /// </summary>
        private bool keepFiles;
        /// <summary>
        /// KeepFiles is a stored flag only; this class itself neither deletes nor keeps any file.
        /// </summary>
        public bool KeepFiles
        {
            get { return keepFiles; }
            set { keepFiles = value; }
        }
        /// <summary>
        /// RetryImport.
        /// </summary>
        private int retryImport;
        /// <summary>
        /// RetryImport and RetryImportReceived are unbounded ints, with no limit or increment logic
        /// here. A caller that raises them by one on each attempt must cap them itself, since in
        /// the default unchecked context adding past int.MaxValue wraps to a negative number.
        /// </summary>
        public int RetryImport
        {
            get { return retryImport; }
            set { retryImport = value; }
        }
        /// <summary>
        /// RetryImportReceived.
        /// </summary>
        private int retryImportReceived;
        public int RetryImportReceived
        {
            get { return retryImportReceived; }
            set { retryImportReceived = value; }
        }
        /// <summary>
        /// SessionId.
        /// </summary>
        private int sessionId;
        /// <summary>
        /// SessionId is a plain int that defaults to 0, so a zero value cannot be told apart from
        /// one that was never assigned.
        /// </summary>
        public int SessionId
        {
            get { return sessionId; }
            set { sessionId = value; }
        }

        /// <summary>
        /// Define los nombres de los campos.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Id.
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// ProcessUser.
            /// </summary>
            public const string ProcessUser = "ProcessUser";
            /// <summary>
            /// InitialDate.
            /// </summary>
            public const string InitialDate = "InitialDate";
            /// <summary>
            /// FinalDate.
            /// </summary>
            public const string FinalDate = "FinalDate";
            /// <summary>
            /// SaveInvoice.
            /// </summary>
            public const string SaveInvoice = "SaveInvoice";
            /// <summary>
            /// SaveReceived.
            /// </summary>
            public const string SaveReceived = "SaveReceived";
            /// <summary>
            /// Complement.
            /// </summary>
            public const string Complement = "Complement";
            /// <summary>
            /// StartOn.
            /// </summary>
            public const string StartOn = "StartOn";
            /// <summary>
            /// EndOn.
            /// </summary>
            public const string EndOn = "EndOn";
            /// <summary>
            /// SearchFinished.
            /// </summary>
            public const string SearchFinished = "SearchFinished";
            /// <summary>
            /// DownloadFinished.
            /// </summary>
            public const string DownloadFinished = "DownloadFinished";
            /// <summary>
            /// ImportFinished.
            /// </summary>
            public const string ImportFinished = "ImportFinished";
            /// <summary>
            /// AmountFind.
            /// </summary>
            public const string AmountFind = "AmountFind";
            /// <summary>
            /// AmountDownload.
            /// </summary>
            public const string AmountDownload = "AmountDownload";
            /// <summary>
            /// AmountImport.
            /// </summary>
            public const string AmountImport = "AmountImport";
            /// <summary>
            /// Overwrite.
            /// </summary>
            public const string Overwrite = "Overwrite";
            /// <summary>
            /// ImportClients.
            /// </summary>
            public const string ImportClients = "ImportClients";
            /// <summary>
            /// ImportSuppliers.
            /// </summary>
            public const string ImportSuppliers = "ImportSuppliers";
            /// <summary>
            /// ImportProducts.
            /// </summary>
            public const string ImportProducts = "ImportProducts";
            /// <summary>
            /// ImportEmployes.
            /// </summary>
            public const string ImportEmployes = "ImportEmployes";
            /// <summary>
            /// ImportSuplierProduct.
            /// </summary>
            public const string ImportSuplierProduct = "ImportSuplierProduct";
            /// <summary>
            /// ImportEmployesProduct.
            /// </summary>
            public const string ImportEmployesProduct = "ImportEmployesProduct";
            /// <summary>
            /// Cookie.
            /// </summary>
            public const string Cookie = "Cookie";
            /// <summary>
            /// Comments.
            /// </summary>
            public const string Comments = "Comments";
            /// <summary>
            /// ImportFinished2.
            /// </summary>
            public const string ImportFinished2 = "ImportFinished2";
            /// <summary>
            /// CancIssued.
            /// </summary>
            public const string CancIssued = "CancIssued";
            /// <summary>
            /// CancReceived.
            /// </summary>
            public const string CancReceived = "CancReceived";
            /// <summary>
            /// Duracion.
            /// </summary>
            public const string Duracion = "Duracion";
            /// <summary>
            /// AproxD.
            /// </summary>
            public const string AproxD = "AproxD";
            /// <summary>
            /// AproxH.
            /// </summary>
            public const string AproxH = "AproxH";
            /// <summary>
            /// AproxM.
            /// </summary>
            public const string AproxM = "AproxM";
            /// <summary>
            /// KeepFiles.
            /// </summary>
            public const string KeepFiles = "KeepFiles";
            /// <summary>
            /// RetryImport.
            /// </summary>
            public const string RetryImport = "RetryImport";
            /// <summary>
            /// RetryImportReceived.
            /// </summary>
            public const string RetryImportReceived = "RetryImportReceived";
            /// <summary>
            /// SessionId.
            /// </summary>
            public const string SessionId = "SessionId";
        }
    }
}

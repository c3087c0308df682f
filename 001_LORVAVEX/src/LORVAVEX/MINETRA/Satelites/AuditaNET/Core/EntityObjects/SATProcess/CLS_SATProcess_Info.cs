/*
 * Holds the settings, progress and counters of one processing run as a plain data object: private
 * backing fields, each exposed through a get/set property that stores and returns the value
 * unchanged. The nested FieldNames class gives one string constant per property, its text equal to
 * the property name. Nothing here checks ranges, order or relations between values. No method has
 * to be called first. A new instance carries only the C# defaults until callers set it.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess
{
	public class CLS_SATProcess_Info
	{
		private int iId;
		private string sProcessUser;
		/// <summary>
		/// Both date ranges read as DateTime.MinValue until set, and nothing here requires
		/// InitialDate to be on or before FinalDate, or StartOn to be before EndOn.
		/// </summary>
		private DateTime dvInitialDate;
		private DateTime dvFinalDate;
		private bool iSaveInvoice;
		private bool iSaveReceived;
		private string sComplement;
		private DateTime dvStartOn;
		private DateTime dvEndOn;
		/// <summary>
		/// The three phase flags are independent of each other: setting ImportFinished does not set
		/// SearchFinished or DownloadFinished.
		/// </summary>
		private bool iSearchFinished;
		private bool iDownloadFinished;
		private bool iImportFinished;
		/// <summary>
		/// The counters start at 0 and accept any int, negative included; nothing keeps
		/// AmountDownload within AmountFind or AmountImport within AmountDownload.
		/// </summary>
		private int iAmountFind;
		private int iAmountDownload;
		private int iAmountImport;
		private bool iOverwrite;
		private bool iImportClients;
		private bool iImportSuppliers;
		private bool iImportProducts;
		private bool iImportEmployes;
		private bool iImportSuplierProduct;
		private bool iImportEmployesProduct;
		private string sCookie;
		private string sComments;
		/// <summary>
		/// These initializers give the same values C# already gives unset fields, so removing them
		/// changes nothing.
		/// </summary>
		private bool iImportFinished2 = false;
		private bool iKeepFiles = false;
		private int iRetryImport = 0;
		private int iRetryImportReceived = 0;

        /// <summary>
        /// Each constant is a separate literal, so renaming a property leaves its constant
        /// unchanged, and anything comparing against these texts still sees the old name.
        /// </summary>
        public class FieldNames
		{
			public const string Id = "Id";
			public const string ProcessUser = "ProcessUser";
			public const string InitialDate = "InitialDate";
			public const string FinalDate = "FinalDate";
			public const string SaveInvoice= "SaveInvoice";
			public const string SaveReceived = "SaveReceived";
			public const string Complement = "Complement";
			public const string StartOn = "StartOn";
			public const string EndOn = "EndOn";
			public const string SearchFinished = "SearchFinished";
			public const string DownloadFinished = "DownloadFinished";
			public const string ImportFinished = "ImportFinished";
			public const string AmountFind = "AmountFind";
			public const string AmountDownload = "AmountDownload";
			public const string AmountImport = "AmountImport";
			public const string Overwrite = "Overwrite";
			public const string ImportClients = "ImportClients";
			public const string ImportSuppliers = "ImportSuppliers";
			public const string ImportProducts = "ImportProducts";
			public const string ImportEmployes = "ImportEmployes";
			public const string ImportSuplierProduct = "ImportSuplierProduct";
			public const string ImportEmployesProduct = "ImportEmployesProduct";
			public const string Cookie = "Cookie";
			public const string Comments = "Comments";
			public const string ImportFinished2 = "ImportFinished2";
			public const string KeepFiles = "KeepFiles";
            public const string RetryImport = "RetryImport";
			public const string RetryImportReceived = "RetryImportReceived";
		};

		/// <summary>
		/// The constructor is empty, so an instance starts with 0, false, null strings and
		/// DateTime.MinValue dates.
		/// </summary>
		public CLS_SATProcess_Info()
		{
			
		}

		public int Id
		{
			get{ return iId;}
			set{ iId = value;}
		}

		public string ProcessUser
		{
			get{ return sProcessUser;}
			set{ sProcessUser = value;}
		}
		public DateTime InitialDate
		{
			get{ return dvInitialDate;}
			set{ dvInitialDate = value;}
		}
		public DateTime FinalDate
		{
			get{ return dvFinalDate;}
			set{ dvFinalDate = value;}
		}
		public bool SaveInvoice
		{
			get{ return iSaveInvoice;}
			set{ iSaveInvoice = value;}
		}
		public bool SaveReceived
		{
			get{ return iSaveReceived;}
			set{ iSaveReceived = value;}
		}
		public string Complement
		{
			get{ return sComplement;}
			set{ sComplement = value;}
		}
		public DateTime StartOn
		{
			get{ return dvStartOn;}
			set{ dvStartOn = value;}
		}
		public DateTime EndOn
		{
			get{ return dvEndOn;}
			set{ dvEndOn = value;}
		}
		public bool SearchFinished
		{
			get{ return iSearchFinished;}
			set{ iSearchFinished = value;}
		}
		public bool DownloadFinished
		{
			get{ return iDownloadFinished;}
			set{ iDownloadFinished = value;}
		}
		public bool ImportFinished
		{
			get{ return iImportFinished;}
			set{ iImportFinished = value;}
		}
		public int AmountFind
		{
			get{ return iAmountFind;}
			set{ iAmountFind = value;}
		}
		public int AmountDownload
		{
			get{ return iAmountDownload;}
			set{ iAmountDownload = value;}
		}
		public int AmountImport
		{
			get{ return iAmountImport;}
			set{ iAmountImport = value;}
		}
		public bool Overwrite
		{
			get{ return iOverwrite;}
			set{ iOverwrite = value;}
		}
		public bool ImportClients
		{
			get{ return iImportClients;}
			set{ iImportClients = value;}
		}
		public bool ImportSuppliers
		{
			get{ return iImportSuppliers;}
			set{ iImportSuppliers = value;}
		}
		public bool ImportProducts
		{
			get{ return iImportProducts;}
			set{ iImportProducts = value;}
		}
		public bool ImportEmployes
		{
			get{ return iImportEmployes;}
			set{ iImportEmployes = value;}
		}
		public bool ImportSuplierProduct
		{
			get{ return iImportSuplierProduct;}
			set{ iImportSuplierProduct = value;}
		}
		public bool ImportEmployesProduct
		{
			get{ return iImportEmployesProduct;}
			set{ iImportEmployesProduct = value;}
		}
		public string Cookie
		{
			get{ return sCookie;}
			set{ sCookie = value;}
		}
		public string Comments
		{
			get{ return sComments;}
			set{ sComments = value;}
		}
		public bool ImportFinished2
		{
			get{ return iImportFinished2;}
			set{ iImportFinished2 = value;}
		}
		public bool KeepFiles
		{
			get{ return iKeepFiles;}
			set{ iKeepFiles = value;}
		}
		/// <summary>
		/// Neither retry counter has an upper limit; in the default unchecked context, incrementing
		/// past int.MaxValue wraps to int.MinValue.
		/// </summary>
		public int RetryImport
		{
			get{ return iRetryImport;}
			set{ iRetryImport = value;}
		}
		public int RetryImportReceived
		{
			get{ return iRetryImportReceived;}
			set{ iRetryImportReceived = value;}
		}
	}
}

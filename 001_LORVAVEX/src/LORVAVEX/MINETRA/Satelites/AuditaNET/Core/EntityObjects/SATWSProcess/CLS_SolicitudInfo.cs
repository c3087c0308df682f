/*
 * Describes one download request as a plain data object. It holds dates, the RFCs involved, the
 * request id and status text as strings, a count of verifications, a status from the Estatus enum,
 * import options and queue values. Each property stores and returns its field unchanged, with no
 * validation. FieldNames gives a text for most properties, with Id mapped to NUM_DOC. The import
 * flags, Overwrite and KeepFiles use the same names and FieldNames texts as CLS_SATProcess_Info.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
	public partial class CLS_SolicitudInfo
	{
        /// <summary>
        /// Every member has an explicit number, so reordering the names keeps the stored ints the
        /// same, while changing a number changes what an already stored value means; for example,
        /// 11 stays Importada and 20 stays Descargada wherever they sit in the list. A cast such as
        /// (Estatus)22 is accepted and has no name.
        /// </summary>
        public enum Estatus {
            Nueva = 0,
            Aceptada = 1,
            EnProceso = 2,
            Terminada = 3,
            Error = 4, 
            Rechazada = 5, 
            Vencida = 6,
            Descargando = 7,
            Extrayendo = 8,
            Importando = 9,
            EsperaDescarga = 10,
            Importada = 11,
            DescargaFallida = 12,
            ExtraccionFallida = 13,
            ImportacionFallida = 14,
            Recuperacion = 15,
            Recuperando = 16,
            EsperaRecuperacion = 17,
            RecuperacionFallida = 18,
            Recuperada = 19,
            Descargada = 20,
            NoRespondida = 21
        }

		/// <summary>
		/// Id is an int keyed by NUM_DOC, while IdSolicitud is a separate string, so the two are
		/// distinct identifiers.
		/// </summary>
		private int iId;
		/// <summary>
		/// All three dates read as DateTime.MinValue until set, and nothing checks that
		/// FechaInicial comes before FechaFinal.
		/// </summary>
		private DateTime iFechaSolicitud;
		private DateTime iFechaInicial;
		private DateTime iFechaFinal;
		private string iRFCSolicitante;
		private string iRFCEmisor;
		private string iRFCReceptor;
		private string iTipoSolicitud;
		private string iIdSolicitud;
		private string iCodEstatus;
		private string iMensaje;
		/// <summary>
		/// Starts at 0 and has no upper bound here.
		/// </summary>
		private int iNumVerificaciones;
		/// <summary>
		/// Defaults to Nueva, the member numbered 0.
		/// </summary>
		private Estatus iEstatus;
        /// <summary>
        /// The description text is independent of iEstatus: setting EstatusAuditaNET does not
        /// update DescEstatusAuditaNET, so the two match only if callers set both.
        /// </summary>
        private string sDescEstatusAuditaNET;
		private bool iOverwrite;
		private bool iImportClients;
		private bool iImportSuppliers;
		private bool iImportProducts;
		private bool iImportEmployes;
		private bool iImportSuplierProduct;
		private bool iImportEmployesProduct;
		private bool iKeepFiles;
		private int iNumeroCFDIs;
		/// <summary>
		/// PrioridadEnCola and NumeroCFDIs accept any int, zero and negative included.
		/// </summary>
		private int iPrioridadEnCola;
		private bool iVerReporte;
        private int iProjectId;

        /// <summary>
        /// There are no constants for DescEstatusAuditaNET or ProjectId, so those two properties
        /// have no text here.
        /// </summary>
        public class FieldNames
        {
			public const string Id = "NUM_DOC";
			public const string FechaSolicitud = "FechaSolicitud";
			public const string FechaInicial = "FechaInicial";
			public const string FechaFinal = "FechaFinal";
			public const string RFCSolicitante = "RFCSolicitante";
			public const string RFCEmisor = "RFCEmisor";
			public const string RFCReceptor = "RFCReceptor";
			public const string TipoSolicitud = "TipoSolicitud";
			public const string IdSolicitud = "IdSolicitud";
			public const string CodEstatus = "CodEstatus";
			public const string Mensaje = "Mensaje";
            public const string EstatusAuditaNET = "EstatusAuditaNET";
            public const string NumVerificaciones = "NumVerificaciones";
			public const string ImportClients = "ImportClients";
			public const string ImportSuppliers = "ImportSuppliers";
			public const string ImportProducts = "ImportProducts";
			public const string ImportEmployes = "ImportEmployes";
			public const string ImportSuplierProduct = "ImportSuplierProduct";
			public const string ImportEmployesProduct = "ImportEmployesProduct";
			public const string Overwrite = "Overwrite";
			public const string KeepFiles = "KeepFiles";
			public const string NumeroCFDIs = "NumeroCFDIs";
			public const string PrioridadEnCola = "PrioridadEnCola";
			public const string VerReporte = "VerReporte";
        };

		public CLS_SolicitudInfo()
		{
			
		}

        public int Id
        {
            get { return iId; }
            set { iId = value; }
        }

        public DateTime FechaSolicitud
        {
            get { return iFechaSolicitud; }
            set { iFechaSolicitud = value; }
        }

        public DateTime FechaInicial
		{
			get{ return iFechaInicial;}
			set{ iFechaInicial = value;}
		}
		public DateTime FechaFinal
		{
			get{ return iFechaFinal;}
			set{ iFechaFinal = value;}
		}
		public string RFCSolicitante
		{
			get{ return iRFCSolicitante;}
			set{ iRFCSolicitante = value;}
		}
		public string RFCEmisor
		{
			get{ return iRFCEmisor;}
			set{ iRFCEmisor = value;}
		}
		public string RFCReceptor
		{
			get{ return iRFCReceptor;}
			set{ iRFCReceptor = value;}
		}
		public string TipoSolicitud
		{
			get{ return iTipoSolicitud;}
			set{ iTipoSolicitud = value;}
		}
		public string IdSolicitud
		{
			get{ return iIdSolicitud;}
			set{ iIdSolicitud = value;}
		}
		public string CodEstatus
		{
			get{ return iCodEstatus;}
			set{ iCodEstatus = value;}
		}
		public string Mensaje
		{
			get{ return iMensaje;}
			set{ iMensaje = value;}
		}
        public int NumVerificaciones
        {
            get { return iNumVerificaciones; }
            set { iNumVerificaciones = value; }
        }
        public Estatus EstatusAuditaNET
		{
			get{ return iEstatus;}
			set{ iEstatus = value;}
		}
        public string DescEstatusAuditaNET
        {
            get { return sDescEstatusAuditaNET; }
            set { sDescEstatusAuditaNET = value; }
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
		public bool KeepFiles
		{
			get{ return iKeepFiles;}
			set{ iKeepFiles = value;}
		}
		public int NumeroCFDIs
		{
			get{ return iNumeroCFDIs;}
			set{ iNumeroCFDIs = value;}
		}
		public int PrioridadEnCola
		{
			get{ return iPrioridadEnCola;}
			set{ iPrioridadEnCola = value;}
		}
		public bool VerReporte
		{
			get{ return iVerReporte;}
			set{ iVerReporte = value;}
		}
        public int ProjectId
        {
            get { return iProjectId; }
            set { iProjectId = value; }
        }
	}

}

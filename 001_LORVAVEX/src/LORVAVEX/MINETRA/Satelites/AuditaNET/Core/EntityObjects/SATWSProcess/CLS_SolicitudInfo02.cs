/*
 * Holds the data for one request record as plain fields, each exposed through a get/set property
 * with no checks or side effects. The nested FieldNames class pairs each property with a string
 * key, and the nested Estatus enum gives the states that EstatusAuditaNET can hold. Nothing is
 * derived or validated here: whatever code fills an instance sets each value, and the values stay
 * as given until changed. A new instance starts with type defaults, so strings are null, numbers
 * are 0, flags are false and Estatus is Nueva.
 */
using System;
using System.Security.Cryptography;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess
{
    /// <summary>
    /// Every member is independent, so the properties can be set in any order and an instance can
    /// be partly filled without error.
    /// </summary>
    public class CLS_SolicitudInfo02
    {
        #region Declarations
        private int _id;
        /// <summary>
        /// The three DateTime fields start at DateTime.MinValue, and nothing here checks that
        /// FechaInicial comes before FechaFinal.
        /// </summary>
        private DateTime _fechaSolicitud;
        private DateTime _fechaInicial;
        private DateTime _fechaFinal;
        private string _rfcSolicitante;
        private string _rfcEmisor;
        private string _rfcReceptor;
        private string _tipoSolicitud;
        private string _idSolicitud;
        private string _codEstatus;
        private string _mensaje;
        private int _numVerificaciones;
        /// <summary>
        /// This field starts as Nueva, because Nueva is the enum member with value 0 and 0 is the
        /// default.
        /// </summary>
        private Estatus _estatusAuditaNET;
        private string _descEstatusAuditaNET;
        /// <summary>
        /// This flag and the import and KeepFiles flags below default to false, so each is off
        /// unless a caller turns it on.
        /// </summary>
        private bool _overwrite;
        private bool _importClients;
        private bool _importSuppliers;
        private bool _importProducts;
        private bool _importEmployes;
        private bool _importSuplierProduct;
        private bool _importEmployesProduct;
        private bool _keepFiles;
        private int _numeroCFDIs;
        private int _prioridadEnCola;
        private bool _verReporte;
        private int _projectId;
        private string _estatusGeneral;
        private string _tipoComprobanteSolicitud;
        #endregion

        #region Contructors

        /// <summary>
        /// The constructor sets nothing, so each field keeps its default until a property setter
        /// runs.
        /// </summary>
        public CLS_SolicitudInfo02()
        {
        }
        #endregion

        /// <summary>
        /// Like every property in this class, this one reads and writes its field directly, so null
        /// strings, negative numbers and any date pass through unchanged.
        /// </summary>
        public int Id
        {
            get { return _id; }
            set { _id = value; }
        }
        public DateTime FechaSolicitud
        {
            get { return _fechaSolicitud; }
            set { _fechaSolicitud = value; }
        }
        public DateTime FechaInicial
        {
            get { return _fechaInicial; }
            set { _fechaInicial = value; }
        }
        public DateTime FechaFinal
        {
            get { return _fechaFinal; }
            set { _fechaFinal = value; }
        }
        public string RFCSolicitante
        {
            get { return _rfcSolicitante; }
            set { _rfcSolicitante = value; }
        }
        public string RFCEmisor
        {
            get { return _rfcEmisor; }
            set { _rfcEmisor = value; }
        }
        public string RFCReceptor
        {
            get { return _rfcReceptor; }
            set { _rfcReceptor = value; }
        }
        public string TipoSolicitud
        {
            get { return _tipoSolicitud; }
            set { _tipoSolicitud = value; }
        }
        public string IdSolicitud
        {
            get { return _idSolicitud; }
            set { _idSolicitud = value; }
        }
        public string CodEstatus
        {
            get { return _codEstatus; }
            set { _codEstatus = value; }
        }
        public string Mensaje
        {
            get { return _mensaje; }
            set { _mensaje = value; }
        }
        public int NumVerificaciones
        {
            get { return _numVerificaciones; }
            set { _numVerificaciones = value; }
        }
        /// <summary>
        /// The setter also takes an Estatus cast from an integer outside the declared members, for
        /// example (Estatus)99, because nothing checks it with Enum.IsDefined.
        /// </summary>
        public Estatus EstatusAuditaNET
        {
            get { return _estatusAuditaNET; }
            set { _estatusAuditaNET = value; }
        }
        public string DescEstatusAuditaNET
        {
            get { return _descEstatusAuditaNET; }
            set { _descEstatusAuditaNET = value; }
        }
        public bool Overwrite
        {
            get { return _overwrite; }
            set { _overwrite = value; }
        }
        public bool ImportClients
        {
            get { return _importClients; }
            set { _importClients = value; }
        }
        public bool ImportSuppliers
        {
            get { return _importSuppliers; }
            set { _importSuppliers = value; }
        }
        public bool ImportProducts
        {
            get { return _importProducts; }
            set { _importProducts = value; }
        }
        public bool ImportEmployes
        {
            get { return _importEmployes; }
            set { _importEmployes = value; }
        }
        public bool ImportSuplierProduct
        {
            get { return _importSuplierProduct;  }
            set { _importSuplierProduct = value; }
        }
        public bool ImportEmployesProduct
        {
            get { return _importEmployesProduct; }
            set { _importEmployesProduct = value; }
        }
        public bool KeepFiles
        {
            get { return _keepFiles; }
            set { _keepFiles = value; }
        }
        public int NumeroCFDIs
        {
            get { return _numeroCFDIs; }
            set { _numeroCFDIs = value; }
        }
        /// <summary>
        /// PrioridadEnCola is a plain int with no range limit, so zero and negative values are
        /// stored as given.
        /// </summary>
        public int PrioridadEnCola
        {
            get { return _prioridadEnCola; }
            set { _prioridadEnCola = value; }

        }
        public bool VerReporte
        {
            get { return _verReporte; }
            set { _verReporte = value; }
        }
        public int ProjectId
        {
            get { return _projectId; }
            set { _projectId = value; }
        }

        public string EstatusGeneral
        {
            get { return _estatusGeneral; }
            set { _estatusGeneral = value; }
        }

        public string TipoComprobanteSolicitud
        {
            get { return _tipoComprobanteSolicitud; }
            set { _tipoComprobanteSolicitud = value; }
        }


        /// <summary>
        /// The keys match the property names except Id, which maps to "NUM_DOC". A lookup by
        /// property name therefore fails for Id.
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

            public const string EstatusGeneral = "EstatusGeneral";
            public const string TipoComprobanteSolicitud = "TipoComprobanteSolicitud";
            /// <summary>
            /// ColorStatus has a key here even though its field and property are declared at the
            /// end of the class, after the enum.
            /// </summary>
            public const string ColorStatus = "ColorStatus";
        }

        /// <summary>
        /// Only Nueva has an explicit value, and each later member is one more than the member
        /// before it. Adding or reordering a member shifts the numbers of all members after it,
        /// which changes the meaning of any integer that was stored earlier.
        /// </summary>
        public enum Estatus
        {
            Nueva = 0, Aceptada, EnProceso, Terminada, Error, Rechazada, Vencida,
            /// <summary>
            /// Counting on from Nueva = 0 gives Descargando = 7, EsperaDescarga = 10, Importada =
            /// 11, ImportacionFallida = 14, Recuperada = 19 and NoRespondida = 21.
            /// </summary>
            Descargando, Extrayendo, Importando, EsperaDescarga, Importada
            ,DescargaFallida, ExtraccionFallida, ImportacionFallida
            , Recuperacion, Recuperando, EsperaRecuperacion, RecuperacionFallida, Recuperada
            , Descargada, NoRespondida
        }

        /// <summary>
        /// This field is null until it is set, just like the string fields in the Declarations
        /// region.
        /// </summary>
        private string _colorStatus;
        public string ColorStatus
        {
            get { return _colorStatus; }
            set { _colorStatus = value; }
        }
    }
}

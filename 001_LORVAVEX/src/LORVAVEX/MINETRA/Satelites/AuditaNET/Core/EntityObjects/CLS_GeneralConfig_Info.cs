/*
 * Holds the general settings record as plain properties: folder and import paths, import toggles,
 * display switches, download, import, monitor and backup modes, day-based intervals and output
 * options. Each property only stores and returns its backing field with no checks. Validating
 * values is therefore left to whoever fills or reads the object. The nested enums type the mode
 * settings, and FieldNames maps each setting to a string name that often differs from the property
 * name.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_GeneralConfig_Info
    {
        #region "  Atributos  "

        /// <summary>
        /// An unset instance follows the language defaults: null strings, false flags, zero ints
        /// and the value-0 member of each enum.
        /// </summary>
        private int _Id;
        private string _TipoFecha;
        private string _FolderFacturasEmitidas;
        private string _FolderFacturasRecibidas;
        private string _FolderRetencionesEmitidas;
        private string _FolderRetencionesRecibidas;
        /// <summary>
        /// Path fields are null until set, and nothing here normalizes separators or checks that
        /// the folders exist.
        /// </summary>
        private string _ImportXMLPath;
        private string _ImportErrorPath;
        private string _ImportProcessedPath;
        /// <summary>
        /// All six of these backing fields keep the AutoImmport spelling, including the two whose
        /// properties are spelled AutoImport.
        /// </summary>
        private bool _AutoImmportClient;
        private bool _AutoImmportSupplier;
        private bool _AutoImmportTrabajador;
        private bool _AutoImmportProduct;
        private bool _AutoImmportSupplierProduct;
        private bool _AutoImmportTrabajadorProduct;
        /// <summary>
        /// The three MostrarImpuestos flags are independent booleans; setting one does not change
        /// the others.
        /// </summary>
        private bool _MostrarImpuestos;
        private bool _MostrarImpuestosSum;
        private bool _MostrarImpuestosDet;
        /// <summary>
        /// ImportarEspirit and IDProyEspirit are stored separately, and a true flag does not
        /// require an ID.
        /// </summary>
        private bool _ImportarEspirit;
        private string _IDProyEspirit;
        private string _ContrasenaSAT;
        private string _FormatOutputName;
        private int _IntervalDays;
        private bool _TryMonth;
        private int _PartDay1;
        private int _PartDay2;
        private int _frecuenciaDescarga;
        /// <summary>
        /// Typed TipoDescarga despite its name, so it holds one of three choices rather than a
        /// yes/no.
        /// </summary>
        private TipoDescarga _descargaAutomatica;
        private TipoImportacion _ImportacionAutomatica;
        private TipoMonitor _MonitorAutomatico;
        private bool _VisualizarInmediatamente;
        private string _DownloadZipPath;
        private TipoRespaldo _TypeBackupZip;
        private bool _ForceAnalysis;
        private bool _LimpiarBitacora;
        private int _DiasAntiguedad;
        private string _OutputPath;
        private bool _VisualizarResumen;
        /// <summary>
        /// A plain int rather than one of the enums below, so no named values constrain it.
        /// </summary>
        private int _TipoMigracion;
        private bool _EstadoDeCuentaCombustible;
        #endregion

        #region "  Enumerados  "

        /// <summary>
        /// An unset descargaAutomatica reads as Preguntar, the member with value 0.
        /// </summary>
        public enum TipoDescarga
        {
            Preguntar,
            Automatica,
            Manual
        }

        /// <summary>
        /// Value 0 is Automatica here and Automatico in TipoMonitor, so a new instance starts with
        /// those two.
        /// </summary>
        public enum TipoImportacion
        {
            Automatica,
            Manual
        }

        public enum TipoMonitor
        {
            Automatico,
            Manual
        }

        /// <summary>
        /// Members are numbered 0 to 3 in order with no Flags attribute, so Ambas is a single value
        /// of its own and Ninguna is the default.
        /// </summary>
        public enum TipoRespaldo
        {
            Ninguna,
            Local,
            Centralizada,
            Ambas
        }

        #endregion

        #region "  Propiedades  "

        public int Id
        {
            get
            {
                return _Id;
            }
            set
            {
                _Id = value;
            }
        }

        /// <summary>
        /// A free string; no enum or check limits which values it accepts.
        /// </summary>
        public string TipoFecha
        {
            get
            {
                return _TipoFecha;
            }
            set
            {
                _TipoFecha = value;
            }
        }

        public string FolderFacturasEmitidas
        {
            get
            {
                return _FolderFacturasEmitidas;
            }
            set
            {
                _FolderFacturasEmitidas = value;
            }
        }

        public string FolderFacturasRecibidas
        {
            get
            {
                return _FolderFacturasRecibidas;
            }
            set
            {
                _FolderFacturasRecibidas = value;
            }
        }

        public string FolderRetencionesEmitidas
        {
            get
            {
                return _FolderRetencionesEmitidas;
            }
            set
            {
                _FolderRetencionesEmitidas = value;
            }
        }

        public string FolderRetencionesRecibidas
        {
            get
            {
                return _FolderRetencionesRecibidas;
            }
            set
            {
                _FolderRetencionesRecibidas = value;
            }
        }

        /// <summary>
        /// ImportXMLPath, ImportErrorPath and ImportProcessedPath are independent strings; nothing
        /// here keeps them distinct.
        /// </summary>
        public string ImportXMLPath
        {
            get
            {
                return _ImportXMLPath;
            }
            set
            {
                _ImportXMLPath = value;
            }
        }

        public string ImportErrorPath
        {
            get
            {
                return _ImportErrorPath;
            }
            set
            {
                _ImportErrorPath = value;
            }
        }

        public string ImportProcessedPath
        {
            get
            {
                return _ImportProcessedPath;
            }
            set
            {
                _ImportProcessedPath = value;
            }
        }

        public bool AutoImmportClient
        {
            get
            {
                return _AutoImmportClient;
            }
            set
            {
                _AutoImmportClient = value;
            }
        }

        public bool AutoImmportSupplier
        {
            get
            {
                return _AutoImmportSupplier;
            }
            set
            {
                _AutoImmportSupplier = value;
            }
        }

        public bool AutoImmportTrabajador
        {
            get
            {
                return _AutoImmportTrabajador;
            }
            set
            {
                _AutoImmportTrabajador = value;
            }
        }

        public bool AutoImmportProduct
        {
            get
            {
                return _AutoImmportProduct;
            }
            set
            {
                _AutoImmportProduct = value;
            }
        }

        /// <summary>
        /// Spelled AutoImport with a single m, unlike the four AutoImmport properties above, while
        /// it reads the _AutoImmportSupplierProduct field.
        /// </summary>
        public bool AutoImportSupplierProduct
        {
            get
            {
                return _AutoImmportSupplierProduct;
            }
            set
            {
                _AutoImmportSupplierProduct = value;
            }
        }

        /// <summary>
        /// Same spelling split as AutoImportSupplierProduct.
        /// </summary>
        public bool AutoImportTrabajadorProduct
        {
            get
            {
                return _AutoImmportTrabajadorProduct;
            }
            set
            {
                _AutoImmportTrabajadorProduct = value;
            }
        }

        public bool MostrarImpuestos
        {
            get
            {
                return _MostrarImpuestos;
            }
            set
            {
                _MostrarImpuestos = value;
            }
        }

        public bool MostrarImpuestosSum
        {
            get
            {
                return _MostrarImpuestosSum;
            }
            set
            {
                _MostrarImpuestosSum = value;
            }
        }

        public bool MostrarImpuestosDet
        {
            get
            {
                return _MostrarImpuestosDet;
            }
            set
            {
                _MostrarImpuestosDet = value;
            }
        }

        public bool ImportarEspirit
        {
            get
            {
                return _ImportarEspirit;
            }
            set
            {
                _ImportarEspirit = value;
            }
        }

        public string IDProyEspirit
        {
            get
            {
                return _IDProyEspirit;
            }
            set
            {
                _IDProyEspirit = value;
            }
        }

        /// <summary>
        /// Kept as a plain string and returned unchanged.
        /// </summary>
        public string ContrasenaSAT
        {
            get
            {
                return _ContrasenaSAT;
            }
            set
            {
                _ContrasenaSAT = value;
            }
        }

        public string FormatOutputName
        {
            get
            {
                return _FormatOutputName;
            }
            set
            {
                _FormatOutputName = value;
            }
        }

        /// <summary>
        /// IntervalDays, PartDay1, PartDay2 and frecuenciaDescarga accept any int, including zero
        /// or negative values. Callers must apply whatever range they need.
        /// </summary>
        public int IntervalDays
        {
            get
            {
                return _IntervalDays;
            }
            set
            {
                _IntervalDays = value;
            }
        }

        public bool TryMonth
        {
            get
            {
                return _TryMonth;
            }
            set
            {
                _TryMonth = value;
            }
        }

        public int PartDay1
        {
            get
            {
                return _PartDay1;
            }
            set
            {
                _PartDay1 = value;
            }
        }

        public int PartDay2
        {
            get
            {
                return _PartDay2;
            }
            set
            {
                _PartDay2 = value;
            }
        }

        public int frecuenciaDescarga
        {
            get
            {
                return _frecuenciaDescarga;
            }
            set
            {
                _frecuenciaDescarga = value;
            }
        }

        public TipoDescarga descargaAutomatica
        {
            get
            {
                return _descargaAutomatica;
            }
            set
            {
                _descargaAutomatica = value;
            }
        }

        public TipoImportacion ImportacionAutomatica
        {
            get
            {
                return _ImportacionAutomatica;
            }
            set
            {
                _ImportacionAutomatica = value;
            }
        }

        public TipoMonitor MonitorAutomatico
        {
            get
            {
                return _MonitorAutomatico;
            }
            set
            {
                _MonitorAutomatico = value;
            }
        }

        public bool VisualizarInmediatamente
        {
            get
            {
                return _VisualizarInmediatamente;
            }
            set
            {
                _VisualizarInmediatamente = value;
            }
        }

        public string DownloadZipPath
        {
            get
            {
                return _DownloadZipPath;
            }
            set
            {
                _DownloadZipPath = value;
            }
        }

        /// <summary>
        /// Holds one TipoRespaldo member, but any int cast to the enum is also stored as is.
        /// </summary>
        public TipoRespaldo TypeBackupZip
        {
            get
            {
                return _TypeBackupZip;
            }
            set
            {
                _TypeBackupZip = value;
            }
        }

        public bool ForceAnalysis
        {
            get
            {
                return _ForceAnalysis;
            }
            set
            {
                _ForceAnalysis = value;
            }
        }

        public bool LimpiarBitacora
        {
            get
            {
                return _LimpiarBitacora;
            }
            set
            {
                _LimpiarBitacora = value;
            }
        }

        /// <summary>
        /// Accepts any int, and nothing ties it to LimpiarBitacora being true.
        /// </summary>
        public int DiasAntiguedad
        {
            get
            {
                return _DiasAntiguedad;
            }
            set
            {
                _DiasAntiguedad = value;
            }
        }

        public string OutputPath
        {
            get
            {
                return _OutputPath;
            }
            set
            {
                _OutputPath = value;
            }
        }

        public bool VisualizarResumen
        {
            get
            {
                return _VisualizarResumen;
            }
            set
            {
                _VisualizarResumen = value;
            }
        }

        public int TipoMigracion
        {
            get
            {
                return _TipoMigracion;
            }
            set
            {
                _TipoMigracion = value;
            }
        }

        public bool EstadoDeCuentaCombustible
        {
            get
            {
                return _EstadoDeCuentaCombustible;
            }
            set
            {
                _EstadoDeCuentaCombustible = value;
            }
        }

        #endregion

        #region "  Constantes  "

        /// <summary>
        /// Maps each setting to a string name. Several differ from the property, such as
        /// FolderFacturasRecibidas to "dirfacRecibidas" and ImportXMLPath to "dirImport", so
        /// renaming a property does not change its name here.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Uses "NUM_DOC", matching the other classes in this namespace.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string FolderFacturasRecibidas = "dirfacRecibidas";
            public const string FolderFacturasEmitidas = "dirfacEmitidas";
            public const string FolderRetencionesRecibidas = "dirRetRecibidas";
            public const string FolderRetencionesEmitidas = "dirRetEmitidas";
            public const string TipoFecha = "TipoFecha";
            public const string ImportXMLPath = "dirImport";
            public const string ImportErrorPath = "dirError";
            public const string ImportProcessedPath = "dirProcessed";
            public const string AutoImportClient = "importClient";
            public const string AutoImportSupplier = "importSupplier";
            public const string AutoImportTrabajador = "importTrabajador";
            /// <summary>
            /// Some constant names here are plural, such as AutoImportProducts, while their values
            /// stay singular, as in "importProduct".
            /// </summary>
            public const string AutoImportProducts = "importProduct";
            public const string AutoImportSupplierProducts = "importSupplierProduct";
            public const string AutoImportTrabajadorProducts = "importTrabajadorProduct";
            public const string MostrarImpuestosSum = "MostrarImpuestosSum";
            public const string MostrarImpuestosDet = "MostrarImpuestosDet";
            public const string MostrarImpuestos = "MostrarImpuestos";
            public const string ImportarEspirit = "ImportarEspirit";
            public const string IDProyEspirit = "IDProyEspirit";
            public const string ContrasenaSAT = "ContrasenaSAT";
            public const string FormatOutputName = "FormatOutputName";
            public const string IntervalDays = "IntervalDays";
            public const string TryMonth = "TryMonth";
            public const string PartDay1 = "PartDay1";
            public const string PartDay2 = "PartDay2";
            public const string frecuenciaDescarga = "frecuenciaDescarga";
            public const string descargaAutomatica = "descargaAutomatica";
            public const string ImportacionAutomatica = "ImportacionAutomatica";
            public const string MonitorAutomatico = "MonitorAutomatico";
            public const string VisualizarInmediatamente = "VisualizarInmediatamente";
            public const string DownloadZipPath = "DownloadZipPath";
            public const string TypeBackupZip = "TypeBackupZip";
            public const string ForceAnalysis = "ForceAnalysis";
            public const string LimpiarBitacora = "LimpiarBitacora";
            public const string DiasAntiguedad = "DiasAntiguedad";
            public const string OutputPath = "OutputPath";
            public const string VisualizarResumen = "VisualizarResumen";
            public const string EstadoDeCuentaCombustible = "EstadoDeCuentaCombustible";
        }

        #endregion

    }
}

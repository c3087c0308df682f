
/*
 * Holds configuration for the blacklist feature as plain strings: one value for each list
 * category, the two catalog URLs, three folder paths and one email setting. Each property reads
 * and writes its private backing field directly. No constructor or default value exists, so every
 * setting is null until a caller assigns it. Nothing is validated, trimmed or combined, so any
 * check for missing or malformed values belongs to the code that reads this object.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public class CLS_ConfigListasNegrasInfo
    {
        /// <summary>
        /// One private string backs each public property below, and the class touches the field
        /// nowhere else; the properties behave exactly like auto-properties.
        /// </summary>
        private string _Listado69;
        private string _Listado69B;
        /// <summary>
        /// The settings from here through _SentenciasFavorables form one group, one string per list
        /// category; the class treats them all the same and links none of them to any other
        /// setting.
        /// </summary>
        private string _Cancelados;
        private string _CondonadosMultas;
        private string _CondonadosConcursoMercantil;
        private string _CondonadosRecargos;
        private string _CondonadosDecreto;
        private string _RetornoInversiones;
        private string _Exigibles;
        private string _Firmes;
        private string _NoLocalizados;
        private string _Sentencias;
        private string _Eliminados;
        private string _Definitivos;
        private string _Desvirtuados;
        private string _Presuntos;
        private string _SentenciasFavorables;
        /// <summary>
        /// The two catalog URLs are stored as given: no format check is done and no Uri is built,
        /// so a bad value only fails where it is used.
        /// </summary>
        private string _URLCatalogo69;
        private string _URLCatalogo69B;
        /// <summary>
        /// The three path fields hold raw strings: they are not combined, normalized or checked for
        /// existence, and nothing ensures they differ from one another.
        /// </summary>
        private string _HistorialPath;
        private string _DescargasPath;
        private string _TemporalPath;
        private string _EmailArticulo69;

        /// <summary>
        /// Every accessor in this class follows this same pattern. The getter returns whatever was
        /// last assigned, or null if nothing was, and the setter accepts any value, including null
        /// and the empty string.
        /// </summary>
        public string Listado69
        {
            get
            {
                return _Listado69;
            }
            set
            {
                _Listado69 = value;
            }
        }
        public string Listado69B
        {
            get
            {
                return _Listado69B;
            }
            set
            {
                _Listado69B = value;
            }
        }
        public string Cancelados
        {
            get
            {
                return _Cancelados;
            }
            set
            {
                _Cancelados = value;
            }
        }
        public string CondonadosMultas
        {
            get
            {
                return _CondonadosMultas;
            }
            set
            {
                _CondonadosMultas = value;
            }
        }
        public string CondonadosConcursoMercantil
        {
            get
            {
                return _CondonadosConcursoMercantil;
            }
            set
            {
                _CondonadosConcursoMercantil = value;
            }
        }
        public string CondonadosRecargos
        {
            get
            {
                return _CondonadosRecargos;
            }
            set
            {
                _CondonadosRecargos = value;
            }
        }
        public string CondonadosDecreto
        {
            get
            {
                return _CondonadosDecreto;
            }
            set
            {
                _CondonadosDecreto = value;
            }
        }
        public string RetornoInversiones
        {
            get
            {
                return _RetornoInversiones;
            }
            set
            {
                _RetornoInversiones = value;
            }
        }
        public string Exigibles
        {
            get
            {
                return _Exigibles;
            }
            set
            {
                _Exigibles = value;
            }
        }
        public string Firmes
        {
            get
            {
                return _Firmes;
            }
            set
            {
                _Firmes = value;
            }
        }
        public string NoLocalizados
        {
            get
            {
                return _NoLocalizados;
            }
            set
            {
                _NoLocalizados = value;
            }
        }
        public string Sentencias
        {
            get
            {
                return _Sentencias;
            }
            set
            {
                _Sentencias = value;
            }
        }
        public string Eliminados
        {
            get
            {
                return _Eliminados;
            }
            set
            {
                _Eliminados = value;
            }
        }
        public string Definitivos
        {
            get
            {
                return _Definitivos;
            }
            set
            {
                _Definitivos = value;
            }
        }
        public string Desvirtuados
        {
            get
            {
                return _Desvirtuados;
            }
            set
            {
                _Desvirtuados = value;
            }
        }
        public string Presuntos
        {
            get
            {
                return _Presuntos;
            }
            set
            {
                _Presuntos = value;
            }
        }
        public string SentenciasFavorables
        {
            get
            {
                return _SentenciasFavorables;
            }
            set
            {
                _SentenciasFavorables = value;
            }
        }
        /// <summary>
        /// Consumers that build requests from this value must handle null themselves, because the
        /// object can be created and passed on with no URL set.
        /// </summary>
        public string URLCatalogo69
        {
            get
            {
                return _URLCatalogo69;
            }
            set
            {
                _URLCatalogo69 = value;
            }
        }
        public string URLCatalogo69B
        {
            get
            {
                return _URLCatalogo69B;
            }
            set
            {
                _URLCatalogo69B = value;
            }
        }
        /// <summary>
        /// As with the other paths, a null or empty value passes through unchanged to whatever code
        /// opens or writes files under it.
        /// </summary>
        public string HistorialPath
        {
            get
            {
                return _HistorialPath;
            }
            set
            {
                _HistorialPath = value;
            }
        }
        public string DescargasPath
        {
            get
            {
                return _DescargasPath;
            }
            set
            {
                _DescargasPath = value;
            }
        }
        public string TemporalPath
        {
            get
            {
                return _TemporalPath;
            }
            set
            {
                _TemporalPath = value;
            }
        }
        /// <summary>
        /// Stored as a single string; whether it holds one address or several is left to the
        /// reader.
        /// </summary>
        public string EmailArticulo69
        {
            get
            {
                return _EmailArticulo69;
            }
            set
            {
                _EmailArticulo69 = value;
            }
        }



    }
}

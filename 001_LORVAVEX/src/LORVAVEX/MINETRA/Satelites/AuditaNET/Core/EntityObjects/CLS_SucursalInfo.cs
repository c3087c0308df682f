
/*
 * Holds one branch record as an int Id plus string properties over private fields. The strings are
 * a name, an RFC, a street address split into street, numbers, reference, neighbourhood, locality,
 * municipality, state, country and postal code, a phone number and LugarExpedicion.
 * DataBaseFieldName gives the column name for each property.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_SucursalInfo
    {
        public class DataBaseFieldName
        {
            /// <summary>
            /// Id maps to the key column "NUM_DOC". Every other constant's value is its name
            /// without the m_ prefix; for example, m_CodigoPostal is "CodigoPostal".
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string m_Nombre = "Nombre";
            public const string m_RFC = "RFC";
            public const string m_Calle = "Calle";
            public const string m_NoExterior = "NoExterior";
            public const string m_NoInterior = "NoInterior";
            public const string m_Referencia = "Referencia";
            public const string m_Colonia = "Colonia";
            public const string m_Localidad = "Localidad";
            public const string m_Municipio = "Municipio";
            public const string m_Estado = "Estado";
            public const string m_Pais = "Pais";
            public const string m_CodigoPostal = "CodigoPostal";
            public const string m_Telefono = "Telefono";
            public const string m_LugarExpedicion = "LugarExpedicion";
        }


        #region [Variables Locales]
        /// <summary>
        /// The constructor sets nothing, so Id reads 0 and any address part never assigned reads
        /// back as null, not as an empty string.
        /// </summary>
        private int _Id;
        private string _Nombre;
        private string _RFC;
        private string _Calle;
        /// <summary>
        /// NoExterior and NoInterior are strings, so values such as "12-B" are kept exactly as
        /// given, with no numeric parsing.
        /// </summary>
        private string _NoExterior;
        private string _NoInterior;
        private string _Referencia;
        private string _Colonia;
        private string _Localidad;
        private string _Municipio;
        private string _Estado;
        private string _Pais;
        /// <summary>
        /// CodigoPostal is a string, so a leading zero, as in "01000", is preserved, which a
        /// numeric type would drop.
        /// </summary>
        private string _CodigoPostal;
        private string _Telefono;
        private string _LugarExpedicion;
        #endregion
        #region [ Constructor normal ]
        public CLS_SucursalInfo()
        {
        }
        #endregion

        #region Propiedades

        
        /// <summary>
        /// Each property below pairs with the DataBaseFieldName constant of the same name plus m_;
        /// for example, Nombre reads and writes the "Nombre" column.
        /// </summary>
        public int Id
		{
			get{ return this._Id; }
			set { this._Id = value; }
		}
        
        public string Nombre
        {
            get { return this._Nombre; }
            set { this._Nombre = value; }
        }
        
        public string RFC
        {
            get { return this._RFC; }
            set { this._RFC = value; }
        }
        
        public string Calle
        {
            get { return this._Calle; }
            set { this._Calle = value; }
        }
        
        public string NoExterior
        {
            get { return this._NoExterior; }
            set { this._NoExterior = value; }
        }
        
        public string NoInterior
        {
            get { return this._NoInterior; }
            set { this._NoInterior = value; }
        }
        
        public string Referencia
        {
            get { return this._Referencia; }
            set { this._Referencia = value; }
        }
        
        public string Colonia
        {
            get { return this._Colonia; }
            set { this._Colonia = value; }
        }
        
        public string Localidad
        {
            get { return this._Localidad; }
            set { this._Localidad = value; }
        }
        
        public string Municipio
        {
            get { return this._Municipio; }
            set { this._Municipio = value; }
        }
        
        public string Estado
        {
            get { return this._Estado; }
            set { this._Estado = value; }
        }
        
        public string Pais
        {
            get { return this._Pais; }
            set { this._Pais = value; }
        }
        
        public string CodigoPostal
        {
            get { return this._CodigoPostal; }
            set { this._CodigoPostal = value; }
        }
        
        public string Telefono
        {
            get { return this._Telefono; }
            set { this._Telefono = value; }
        }
        
        /// <summary>
        /// LugarExpedicion has its own column, "LugarExpedicion", separate from the street and
        /// postal fields above, and is set independently of them.
        /// </summary>
        public string LugarExpedicion
        {
            get { return this._LugarExpedicion; }
            set { this._LugarExpedicion = value; }
        }


        #endregion
    }
}

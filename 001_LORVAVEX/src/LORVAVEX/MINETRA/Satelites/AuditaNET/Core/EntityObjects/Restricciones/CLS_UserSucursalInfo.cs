namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones
{
    /// <summary>
    /// Clase de información.
    /// </summary>
    public class CLS_UserSucursalInfo
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public CLS_UserSucursalInfo()
        {
        }
        /// <summary>
        /// Identificador.
        /// </summary>
        private int um_doc;
        public int Id
        {
            get { return um_doc; }
            set { um_doc = value; }
        }
        /// <summary>
        /// Usuario.
        /// </summary>
        private string usuario;
        public string Usuario
        {
            get { return usuario; }
            set { usuario = value; }
        }
        /// <summary>
        /// Sucursal.
        /// </summary>
        private string sucursal;
        public string Sucursal
        {
            get { return sucursal; }
            set { sucursal = value; }
        }

        /// <summary>
        /// Clase con los nombres.
        /// </summary>
        public class FieldName
        {
            /// <summary>
            /// Identificador.
            /// </summary>
            public const string Id = "num_doc";
            /// <summary>
            /// Usuario.
            /// </summary>
            public const string Usuario = "AsignadoAUsuario";
            /// <summary>
            /// Sucursal.
            /// </summary>
            public const string Sucursal = "Sucursal";
        }
    }
}

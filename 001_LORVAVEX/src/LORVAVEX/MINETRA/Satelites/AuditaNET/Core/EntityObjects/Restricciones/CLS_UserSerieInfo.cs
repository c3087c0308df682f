namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Restricciones
{
    /// <summary>
    /// Información de la clase.
    /// </summary>
    public class CLS_UserSerieInfo
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public CLS_UserSerieInfo()
        {
        }
        /// <summary>
        /// Id.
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
        /// Serie.
        /// </summary>
        private string serie;
        public string Serie
        {
            get { return serie; }
            set { serie = value; }
        }
        /// <summary>
        /// Clase de nombre de campo.
        /// </summary>
        public class FieldName
        {
            /// <summary>
            /// Id.
            /// </summary>
            public const string Id = "num_doc";
            /// <summary>
            /// Usuario.
            /// </summary>
            public const string Usuario = "AsignadoAUsuario";
            /// <summary>
            /// Serie.
            /// </summary>
            public const string Serie = "Serie";
        }
    }
}

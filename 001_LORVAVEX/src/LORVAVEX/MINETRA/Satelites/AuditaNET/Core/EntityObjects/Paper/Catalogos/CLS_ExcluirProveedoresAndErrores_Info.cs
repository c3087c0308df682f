namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos
{
    /// <summary>
    /// Información de un documento para Excluir.
    /// </summary>
    public class CLS_ExcluirProveedoresAndErrores_Info
    {
        /// <summary>
        /// Crea un nuevo objeto.
        /// </summary>
        public CLS_ExcluirProveedoresAndErrores_Info()
        {
        }

        private int um_doc;
        /// <summary>
        /// Obtiene o establece el identificador.
        /// </summary>
        public int Id
        {
            get { return um_doc; }
            set { um_doc = value; }
        }

        private string numProveedor;
        /// <summary>
        /// Obtiene o establece el numero de proveedor.
        /// </summary>
        public string NumProveedor
        {
            get { return numProveedor; }
            set { numProveedor = value; }
        }

        private string rfcProveedor;
        /// <summary>
        /// Obtiene o establece el RFC del proveedor.
        /// </summary>
        public string RFCProveedor
        {
            get { return rfcProveedor; }
            set { rfcProveedor = value; }
        }

        private string proveedor;
        /// <summary>
        /// Obtiene o establece el proveedor.
        /// </summary>
        public string Proveedor
        {
            get { return proveedor; }
            set { proveedor = value; }
        }

        private string codigoError;
        /// <summary>
        /// Obtiene o establece el Codigo Error.
        /// </summary>
        public string CodigoError
        {
            get { return codigoError; }
            set { codigoError = value; }
        }

        private string descripcionError;
        /// <summary>
        /// Obtiene o establece la Descripcion error.
        /// </summary>
        public string DescripcionError
        {
            get { return descripcionError; }
            set { descripcionError = value; }
        }

        private string tipoExclusion;
        /// <summary>
        /// Obtiene o establece el Tipo de exclusion.
        /// </summary>
        public string TipoExclusion
        {
            get { return tipoExclusion; }
            set { tipoExclusion = value; }
        }

        private string motivoExclusion;
        /// <summary>
        /// Obtiene o establece el Motivo de exclusion.
        /// </summary>
        public string MotivoExclusion
        {
            get { return motivoExclusion; }
            set { motivoExclusion = value; }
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
            /// Número de Proveedor.
            /// </summary>
            public const string NumProveedor = "NumProveedor";
            /// <summary>
            /// RFC del Proveedor.
            /// </summary>
            public const string RFCProveedor = "RFCProveedor";
            /// <summary>
            /// Proveedor.
            /// </summary>
            public const string Proveedor = "Proveedor";
            /// <summary>
            /// Código de Error.
            /// </summary>
            public const string CodigoError = "CodigoError";
            /// <summary>
            /// Descripción de Error.
            /// </summary>
            public const string DescripcionError = "DescripcionError";
            /// <summary>
            /// Tipo de Exclusión.
            /// </summary>
            public const string TipoExclusion = "TipoExclusion";
            /// <summary>
            /// Motivo de Exclusión.
            /// </summary>
            public const string MotivoExclusion = "MotivoExclusion";
        }

        public enum TipoExclusionPaper
        {
            ExcluirProveedor,
            ExcluirError
        }
    }
}

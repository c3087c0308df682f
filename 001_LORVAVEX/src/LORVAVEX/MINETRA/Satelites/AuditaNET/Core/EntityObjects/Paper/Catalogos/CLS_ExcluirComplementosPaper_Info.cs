namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper.Catalogos
{
    /// <summary>
    /// Información de un documento para Excluir.
    /// </summary>
    public class CLS_ExcluirComplementosPaper_Info
    {
        /// <summary>
        /// Crea un nuevo objeto.
        /// </summary>
        public CLS_ExcluirComplementosPaper_Info()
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

        private string doctoPago39;
        /// <summary>
        /// Obtiene o establece el DoctoPago39.
        /// </summary>
        public string DoctoPago39
        {
            get { return doctoPago39; }
            set { doctoPago39 = value; }
        }

        private string motivo;
        /// <summary>
        /// Obtiene o establece el Motivo de Exclusion.
        /// </summary>
        public string Motivo
        {
            get { return motivo; }
            set { motivo = value; }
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
            /// DoctoPago39.
            /// </summary>
            public const string DoctoPago39 = "DoctoPago39";
            /// <summary>
            /// Motivo.
            /// </summary>
            public const string Motivo = "Motivo";
        }
    }
}

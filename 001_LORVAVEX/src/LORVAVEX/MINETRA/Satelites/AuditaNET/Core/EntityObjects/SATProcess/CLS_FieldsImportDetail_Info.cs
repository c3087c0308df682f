namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess
{
    /// <summary>
    /// Información de un Campo para Importación a Software Administrativo.
    /// </summary>
    [System.Diagnostics.DebuggerDisplay("{CampoOrigen} - {CampoDestino} - {TipoCampo}")]
    public class CLS_FieldsImportDetail_Info
    {
        /// <summary>
        /// Crea un nuevo objeto de la clase <see cref="CLS_FieldsImportDetail_Info"/>.
        /// </summary>
        public CLS_FieldsImportDetail_Info()
        {
        }

        private string campoOrigen;
        /// <summary>
        /// Obtiene o establece el campo origen.
        /// </summary>
        public string CampoOrigen
        {
            get { return campoOrigen; }
            set { campoOrigen = value; }
        }

        private string campoDestino;
        /// <summary>
        /// Obtiene o establece el campo destino.
        /// </summary>
        public string CampoDestino
        {
            get { return campoDestino; }
            set { campoDestino = value; }
        }

        private string tipoCampo;
        /// <summary>
        /// Obtiene o establece el tipo del campo.
        /// </summary>
        public string TipoCampo
        {
            get { return tipoCampo; }
            set { tipoCampo = value; }
        }

        private string parametro;
        /// <summary>
        /// Obtiene o establece el parámetro.
        /// </summary>
        public string Parametro
        {
            get { return parametro; }
            set { parametro = value; }
        }

        /// <summary>
        /// Define los nombres de los campos.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Campo Origen.
            /// </summary>
            public const string CampoOrigen = "CampoOrigen";
            /// <summary>
            /// Campo Destino.
            /// </summary>
            public const string CampoDestino = "CampoDestino";
            /// <summary>
            /// Tipo de Campo.
            /// </summary>
            public const string TipoCampo = "TipoCampo";
            /// <summary>
            /// Parámetro.
            /// </summary>
            public const string Parametro = "Parametro";
        }
    }
}

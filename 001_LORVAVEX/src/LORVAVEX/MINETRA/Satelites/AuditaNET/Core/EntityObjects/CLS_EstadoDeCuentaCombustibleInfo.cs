namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Representa una entidad de negocio para el Estado de cuenta de Combustible.
    /// </summary>
    public class CLS_EstadoDeCuentaCombustibleInfo
    {
        #region Nombres de campos
        /// <summary>
        /// Representa los nombres de campos de la propiedad o fila de la tabla.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Id de la Fila.
            /// </summary>
            public const string Id = "NUM_DOC";
            /// <summary>
            /// UUID
            /// </summary>
            public const string UUID = "UUID";
            /// <summary>
            /// TipoOperacion
            /// </summary>
            public const string TipoOperacion = "TipoOperacion";
            /// <summary>
            /// NumeroDeCuenta
            /// </summary>
            public const string NumeroDeCuenta = "NumeroDeCuenta";
            /// <summary>
            /// SubTotal
            /// </summary>
            public const string SubTotal = "SubTotal";
            /// <summary>
            /// Total
            /// </summary>
            public const string Total = "Total";
        }
        #endregion

        #region Variables internas
        private int mId;
        private string mUUID;
        private string mTipoOperacion;
        private string mNumeroDeCuenta;
        private double mSubTotal;
        private double mTotal; 
        #endregion

        #region Constructores
        /// <summary>
        /// Inicializa una nueva instancia de la clase CLS_EstadoDeCuentaCombustibleInfo.
        /// </summary>
        public CLS_EstadoDeCuentaCombustibleInfo() : base()
        { }
        #endregion

        #region Propiedades Publicas
        #region ClsOCC
        /// <summary>
        /// Id de la Fila.
        /// </summary>
        public int Id { get => mId; set => mId = value; }
        /// <summary>
        /// UUID
        /// </summary>
        public string UUID { get => mUUID; set => mUUID = value; }
        /// <summary>
        /// TipoOperacion
        /// </summary>
        public string TipoOperacion { get => mTipoOperacion; set => mTipoOperacion = value; }
        /// <summary>
        /// NumeroDeCuenta
        /// </summary>
        public string NumeroDeCuenta { get => mNumeroDeCuenta; set => mNumeroDeCuenta = value; }
        /// <summary>
        /// SubTotal
        /// </summary>
        public double SubTotal { get => mSubTotal; set => mSubTotal = value; }
        /// <summary>
        /// Total
        /// </summary>
        public double Total { get => mTotal; set => mTotal = value; } 
        #endregion
        #endregion
    }
}

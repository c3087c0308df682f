namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_AgrupacionesSATFieldNames : Zalrevik.Core.EntityObjects.CLS_AgrupacionesInfo.FieldNames
    {
        public class DataBaseFieldName
        {
            #region Propiedades para usar con sentencias SQL
            /// <summary>
            /// Id
            /// </summary>
            public const string Id = "Num_Doc";

            /// <summary>
            /// Nombre
            /// </summary>
            public const string Nombre = "NombreSAT";

            /// <summary>
            /// Descripcion
            /// </summary>
            public const string Descripcion = "DescripcionSAT";

            /// <summary>
            /// PrintFormaName
            /// </summary>
            public const string PrintFormaName = "PrintFormaNameSAT";

            /// <summary>
            /// ParentId
            /// </summary>
            public const string ParentId = "ParentIdSAT";

            /// <summary>
            /// Origen
            /// </summary>
            public const string Origen = "OrigenSAT";

            /// <summary>
            /// TipoComprobante
            /// </summary>
            public const string TipoComprobante = "TipoComprobanteSAT";

            /// <summary>
            /// IsDefault
            /// </summary>
            public const string IsDefault = "IsDefaultSAT";
            #endregion
        }

        #region Constructores
        public CLS_AgrupacionesSATFieldNames() : base()
        { }
        #endregion

        #region Propiedades comunes con la BD y EntityInfo
        /// <summary>
        /// Nombre de la columna o propiedad <b>Id</b>.
        /// </summary>
        public override string Id
        {
            get
            {
                return DataBaseFieldName.Id;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>Nombre</b>.
        /// </summary>
        public override string Nombre
        {
            get
            {
                return DataBaseFieldName.Nombre;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>Descripcion</b>.
        /// </summary>
        public override string Descripcion
        {
            get
            {
                return DataBaseFieldName.Descripcion;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>PrintFormaName</b>.
        /// </summary>
        public override string PrintFormaName
        {
            get
            {
                return DataBaseFieldName.PrintFormaName;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>ParentId</b>.
        /// </summary>
        public override string ParentId
        {
            get
            {
                return DataBaseFieldName.ParentId;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>Origen</b>.
        /// </summary>
        public override string Origen
        {
            get
            {
                return DataBaseFieldName.Origen;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>TipoComprobante</b>.
        /// </summary>
        public override string TipoComprobante
        {
            get
            {
                return DataBaseFieldName.TipoComprobante;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>IsDefault</b>.
        /// </summary>
        public override string IsDefault
        {
            get
            {
                return DataBaseFieldName.IsDefault;
            }
        }
        #endregion

    }
}

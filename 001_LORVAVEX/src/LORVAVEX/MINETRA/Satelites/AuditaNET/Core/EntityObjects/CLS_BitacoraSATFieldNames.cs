namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Nombres de campos de la clase CLS_BitacoraInfo.
    /// </summary>
    public class CLS_BitacoraSATFieldNames : Zalrevik.Core.EntityObjects.CLS_BitacoraInfo.FieldNames
    {
        /// <summary>
        /// Nombres de campos de la tabla <b>CLS_BitacoraInfo</b> de la Base de Datos que tienen
        /// un anexo por el uso de la reingerieria.
        /// </summary>
        public class DataBaseFieldName
        {
            #region Propiedades para usar con sentencias SQL
            /// <summary>
            /// Id
            /// </summary>
            public const string Id = "Num_Doc";

            /// <summary>
            /// FechaImportacion
            /// </summary>
            public const string FechaImportacion = "FechaImportacionSAT";

            /// <summary>
            /// FileName
            /// </summary>
            public const string FileName = "FileNameSAT";

            /// <summary>
            /// FullFileName
            /// </summary>
            public const string FullFileName = "FullFileNameSAT";

            /// <summary>
            /// XML
            /// </summary>
            public const string XML = "XMLSAT";

            /// <summary>
            /// Message
            /// </summary>
            public const string Message = "MessageSAT";

            /// <summary>
            /// IdgMaestra
            /// </summary>
            public const string IdgMaestra = "IdgMaestraSAT";

            /// <summary>
            /// Origen
            /// </summary>
            public const string Origen = "OrigenSAT";

            /// <summary>
            /// Usuario
            /// </summary>
            public const string Usuario = "gUsuarioSAT";

            /// <summary>
            /// Evento
            /// </summary>
            public const string Evento = "EventoSAT";

            /// <summary>
            /// FechaDeEvento
            /// </summary>
            public const string FechaDeEvento = "FechaDeEventoSAT";

            /// <summary>
            /// SolicitudId
            /// </summary>
            public const string SolicitudId = "SolicitudIdSAT";
            #endregion
        }

        #region Constructores
        /// <summary>
        /// Inicializa una nueva instancia de la clase CLS_BitacoraSATFieldNames.
        /// </summary>
        public CLS_BitacoraSATFieldNames() : base()
        { }
        #endregion

        #region Propiedades comunes con la BD y EntityInfo
        /// <summary>
        /// Nombre de la columna o propiedad <b>Evento</b>.
        /// </summary>
        public override string Evento
        {
            get
            {
                return DataBaseFieldName.Evento;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>FechaDeEvento</b>.
        /// </summary>
        public override string FechaDeEvento
        {
            get
            {
                return DataBaseFieldName.FechaDeEvento;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>FechaImportacion</b>.
        /// </summary>
        public override string FechaImportacion
        {
            get
            {
                return DataBaseFieldName.FechaImportacion;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>FileName</b>.
        /// </summary>
        public override string FileName
        {
            get
            {
                return DataBaseFieldName.FileName;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>FullFileName</b>.
        /// </summary>
        public override string FullFileName
        {
            get
            {
                return DataBaseFieldName.FullFileName;
            }
        }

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
        /// Nombre de la columna o propiedad <b>IdgMaestra</b>.
        /// </summary>
        public override string IdgMaestra
        {
            get
            {
                return DataBaseFieldName.IdgMaestra;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>Message</b>.
        /// </summary>
        public override string Message
        {
            get
            {
                return DataBaseFieldName.Message;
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
        /// Nombre de la columna o propiedad <b>Usuario</b>.
        /// </summary>
        public override string Usuario
        {
            get
            {
                return DataBaseFieldName.Usuario;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>XML</b>.
        /// </summary>
        public override string XML
        {
            get
            {
                return DataBaseFieldName.XML;
            }
        }

        /// <summary>
        /// Nombre de la columna o propiedad <b>SolicitudId</b>.
        /// </summary>
        public override string SolicitudId
        {
            get
            {
                return DataBaseFieldName.SolicitudId;
            }
        }
        #endregion
    }
}

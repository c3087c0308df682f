using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess
{
    /// <summary>
    /// Información de un documento con problemas para migrar.
    /// </summary>
    public class CLS_FailImport_Info
    {
        /// <summary>
        /// Crea un nuevo objeto.
        /// </summary>
        public CLS_FailImport_Info()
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

        private string uuid;
        /// <summary>
        /// Obtiene o establece el UUID.
        /// </summary>
        public string Uuid
        {
            get { return uuid; }
            set { uuid = value; }
        }

        private DateTime dateImport;
        /// <summary>
        /// Obtiene o establece la Fecha de importación.
        /// </summary>
        public DateTime DateImport
        {
            get { return dateImport; }
            set { dateImport = value; }
        }

        private string xmlPath;
        /// <summary>
        /// Obtiene o establece la ruta del XML.
        /// </summary>
        public string XmlPath
        {
            get { return xmlPath; }
            set { xmlPath = value; }
        }

        private string xmlContent;
        /// <summary>
        /// Obtiene o establece el contenido del XML.
        /// </summary>
        public string XmlContent
        {
            get { return xmlContent; }
            set { xmlContent = value; }
        }

        private string errorMessage;
        /// <summary>
        /// Obtiene o establece el mensaje de error encontrado.
        /// </summary>
        public string ErrorMessage
        {
            get { return errorMessage; }
            set { errorMessage = value; }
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
            /// UUID.
            /// </summary>
            public const string Uuid = "UUID";
            /// <summary>
            /// Fecha de Importación.
            /// </summary>
            public const string DateImport = "DateImport";
            /// <summary>
            /// Ruta de XML.
            /// </summary>
            public const string XmlPath = "XmlPath";
            /// <summary>
            /// Contenido de XML.
            /// </summary>
            public const string XmlContent = "XmlContent";
            /// <summary>
            /// Mensaje de Error.
            /// </summary>
            public const string ErrorMessage = "ErrorMessage";
        }
    }
}

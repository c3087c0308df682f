/*
 * Holds an integer id and three strings (messages, errors and a UUID) per record through plain
 * get/set properties; it is the element type of the Detalles list in
 * CLS_ConciliacionManualREP_Info.
 */
using System.Xml.Serialization;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    public class CLS_ConciliacionManualFacturasREP_Info
    {
        private int intId;
        private string strMensajes;
        private string strErrores;
        private string strFacturaUUID;

        public CLS_ConciliacionManualFacturasREP_Info()
        {

        }

        /// <summary>
        /// Id reads 0 until assigned, and the string properties read null.
        /// </summary>
        public int Id
        {
            get { return intId; }
            set { intId = value; }
        }

        public string Mensajes
        {
            get { return strMensajes; }
            set { strMensajes = value; }
        }

        public string Errores
        {
            get { return strErrores; }
            set { strErrores = value; }
        }

        public string FacturaUUID
        {
            get { return strFacturaUUID; }
            set { strFacturaUUID = value; }
        }

        /// <summary>
        /// Id maps to NUM_DOC, and Mensajes and Errores map to the singular keys Mensaje and Error.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Mensaje = "Mensaje";
            public const string Error = "Error";
            public const string FacturaUUID = "FacturaUUID";
        }
    }
}

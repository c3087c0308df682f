/*
 * Holds one parent record with an integer id, six text values and a Detalles list of
 * CLS_ConciliacionManualFacturasREP_Info children, so one parent can carry any number of child
 * records. Every property only stores and returns its field, with no validation.
 */
using System.Collections.Generic;
using System.Xml.Serialization;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    public class CLS_ConciliacionManualREP_Info
    {
        private int intId;
        private string strNoDocumentoPago;
        private string strUUID;
        private string strDescripcion;
        private string strMensajeAnterior;
        private string strErrorAnterior;
        private string strAccion;

        /// <summary>
        /// Stays null until Detalles is assigned, so callers must create or set the list before
        /// adding items.
        /// </summary>
        private List<CLS_ConciliacionManualFacturasREP_Info> ltsFacturasREP;

        public CLS_ConciliacionManualREP_Info()
        {

        }

        public int Id
        {
            get { return intId; }
            set { intId = value; }
        }

        public string NoDocumentoPago
        {
            get { return strNoDocumentoPago; }
            set { strNoDocumentoPago = value; }
        }

        public string UUID
        {
            get { return strUUID; }
            set { strUUID = value; }
        }

        public string Descripcion
        {
            get { return strDescripcion; }
            set { strDescripcion = value; }
        }

        /// <summary>
        /// MensajeAnterior and ErrorAnterior are separate from the Mensajes and Errores fields on
        /// the child records, and this class copies nothing between them.
        /// </summary>
        public string MensajeAnterior
        {
            get { return strMensajeAnterior; }
            set { strMensajeAnterior = value; }
        }

        public string ErrorAnterior
        {
            get { return strErrorAnterior; }
            set { strErrorAnterior = value; }
        }

        public string Accion
        {
            get { return strAccion; }
            set { strAccion = value; }
        }

        public List<CLS_ConciliacionManualFacturasREP_Info> Detalles
        {
            get { return ltsFacturasREP; }
            set { ltsFacturasREP = value; }
        }

        /// <summary>
        /// Id maps to NUM_DOC, as in the other entity classes. Detalles has no key here because it
        /// is a nested list, not a single value.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string NoDocumentoPago = "NoDocumentoPago";
            public const string UUID = "UUID";
            public const string Descripcion = "Descripcion";
            public const string MensajeAnterior = "MensajeAnterior";
            public const string ErrorAnterior = "ErrorAnterior";
            public const string Accion = "Accion";
        }
    }
}

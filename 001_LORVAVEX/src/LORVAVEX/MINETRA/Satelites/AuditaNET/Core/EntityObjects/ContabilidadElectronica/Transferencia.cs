/*
 * Holds one transfer entry as seven strings, each mapped to an XML attribute, so XmlSerializer can
 * read or write a Transferencia element in the namespace set on XmlRoot. The properties only store
 * and return their backing fields, with no parsing or checks. The nested FieldName class gives
 * string keys for most of the same values.
 */
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    /// <summary>
    /// XmlSerializer uses this root name and namespace when the class is the top element, so an
    /// incoming document must match both or deserialization throws.
    /// </summary>
    [XmlRoot(ElementName = "Transferencia", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class Transferencia
    {
        private string floBancoOriNal;
        private string floCtaDest;
        private string floBancoDestNal;
        private string floFecha;
        private string floBenef;
        private string floRFC;
        /// <summary>
        /// Monto is kept as text, so the amount is written exactly as assigned, with no decimal
        /// formatting or culture conversion.
        /// </summary>
        private string floMonto;

        public Transferencia()
        {
        }

        /// <summary>
        /// A property left null is left out of the output, since XmlSerializer writes no attribute
        /// for a null string.
        /// </summary>
        [XmlAttribute(AttributeName = "BancoOriNal")]
        public string BancoOriNal
        {
            get { return floBancoOriNal; }
            set { floBancoOriNal = value; }
        }
        [XmlAttribute(AttributeName = "CtaDest")]
        public string CtaDest
        {
            get { return floCtaDest; }
            set { floCtaDest = value; }
        }

        [XmlAttribute(AttributeName = "BancoDestNal")]
        public string BancoDestNal
        {
            get { return floBancoDestNal; }
            set { floBancoDestNal = value; }
        }

        [XmlAttribute(AttributeName = "Fecha")]
        public string Fecha
        {
            get { return floFecha; }
            set { floFecha = value; }
        }

        [XmlAttribute(AttributeName = "Benef")]
        public string Benef
        {
            get { return floBenef; }
            set { floBenef = value; }
        }

        [XmlAttribute(AttributeName = "RFC")]
        public string RFC
        {
            get { return floRFC; }
            set { floRFC = value; }
        }

        [XmlAttribute(AttributeName = "Monto")]
        public string Monto
        {
            get { return floMonto; }
            set { floMonto = value; }
        }

        /// <summary>
        /// ID maps to NUM_DOC, which is not an attribute of this class; the other constants repeat
        /// the attribute names.
        /// </summary>
        public class FieldName
        {
            public const string ID = "NUM_DOC";
            public const string BancoOriNal = "BancoOriNal";
            public const string CtaDest = "CtaDest";
            public const string BancoDestNal = "BancoDestNal";
            public const string Benef = "Benef";
            public const string RFC = "RFC";
            public const string Monto = "Monto";
        }
    }
}

/*
 * Maps one Cheque element of the PolizasPeriodo 1_3 namespace, which Transaccion collects in its
 * Cheque list. Every value is an attribute held as a string. FieldName keeps string keys matching
 * the property names, plus ID as "NUM_DOC".
 */
using System.Xml.Serialization;
using System.Xml;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    [System.Xml.Serialization.XmlRoot(ElementName = "Cheque", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class Cheque
    {
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Num")]
        public string Num { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "BanEmisNal")]
        public string BanEmisNal { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "CtaOri")]
        public string CtaOri { get; set; }
        /// <summary>
        /// Fecha and Monto stay strings because the serializer neither parses nor formats them. For
        /// example, Monto="1500.00" reads and writes back as "1500.00". An absent attribute stays
        /// null.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Fecha")]
        public string Fecha { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Benef")]
        public string Benef { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "RFC")]
        public string RFC { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Monto")]
        public string Monto { get; set; }

        public class FieldName
        {
            public const string ID = "NUM_DOC";
            public const string Num = "Num";
            public const string BanEmisNal = "BanEmisNal";
            public const string CtaOri = "CtaOri";
            public const string Fecha = "Fecha";
            public const string Benef = "Benef";
            public const string RFC = "RFC";
            public const string Monto = "Monto";
        }
    }
}

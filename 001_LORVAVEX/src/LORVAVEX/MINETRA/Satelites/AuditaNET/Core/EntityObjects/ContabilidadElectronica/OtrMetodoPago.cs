/*
 * Maps one OtrMetodoPago element of the PolizasPeriodo 1_3 namespace, collected in Transaccion's
 * OtrMetodoPago list. Its five values are string attributes, and FieldName keys match them plus ID
 * as "NUM_DOC".
 */
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    [System.Xml.Serialization.XmlRoot(ElementName = "OtrMetodoPago", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class OtrMetodoPago
    {
        [System.Xml.Serialization.XmlAttribute(AttributeName = "MetPagoPol")]
        public string MetPagoPol { get; set; }
        /// <summary>
        /// Fecha and Monto are strings, so dates and amounts pass through exactly as written, with
        /// no culture-dependent parsing or formatting by the serializer.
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
            public const string MetPagoPol = "MetPagoPol";
            public const string Fecha = "Fecha";
            public const string Benef = "Benef";
            public const string RFC = "RFC";
            public const string Monto = "Monto";
        }
    }
}

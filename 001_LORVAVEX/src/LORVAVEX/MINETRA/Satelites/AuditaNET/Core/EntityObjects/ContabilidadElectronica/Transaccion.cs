/*
 * Maps one Transaccion element of the PolizasPeriodo 1_3 namespace, collected in Poliza's
 * Transaccion list. It holds six flattened child lists, one per supporting element type, and five
 * string attributes. Deserialization sorts each child element into the list of its own type.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    [System.Xml.Serialization.XmlRoot(ElementName = "Transaccion", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class Transaccion
    {
        /// <summary>
        /// On serialization, XmlSerializer writes members in declaration order. So all CompNal
        /// elements come first, then CompNalOtr, CompExt, Cheque, Transferencia and OtrMetodoPago.
        /// Any interleaving in the source document is not kept.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "CompNal", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<CompNal> CompNal { get; set; }
        [System.Xml.Serialization.XmlElement(ElementName = "CompNalOtr", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<CompNalOtr> CompNalOtr { get; set; }
        [System.Xml.Serialization.XmlElement(ElementName = "CompExt", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<CompExt> CompExt { get; set; }
        [System.Xml.Serialization.XmlElement(ElementName = "Cheque", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<Cheque> Cheque { get; set; }
        [System.Xml.Serialization.XmlElement(ElementName = "Transferencia", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<Transferencia> Transferencia { get; set; }
        [System.Xml.Serialization.XmlElement(ElementName = "OtrMetodoPago", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<OtrMetodoPago> OtrMetodoPago { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "NumCta")]
        public string NumCta { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "DesCta")]
        public string DesCta { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Concepto")]
        public string Concepto { get; set; }
        /// <summary>
        /// Debe and Haber stay strings, and nothing here adds or compares them. For example,
        /// Debe="0.00" remains the text "0.00".
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Debe")]
        public string Debe { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Haber")]
        public string Haber { get; set; }

        /// <summary>
        /// The "DesCta" key is held under the constant named FeDesCtacha. Callers must use that
        /// constant name as it stands.
        /// </summary>
        public class FieldName
        {
            public const string ID = "NUM_DOC";
            public const string NumCta = "NumCta";
            public const string FeDesCtacha = "DesCta";
            public const string Concepto = "Concepto";
            public const string Debe = "Debe";
            public const string Haber = "Haber";
        }
    }
}

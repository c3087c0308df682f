/*
 * Maps one CompNalOtr element of the PolizasPeriodo 1_3 namespace, collected in Transaccion's
 * CompNalOtr list. It has three string attributes, with FieldName keys matching them plus ID as
 * "NUM_DOC".
 */
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    [System.Xml.Serialization.XmlRoot(ElementName = "CompNalOtr", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class CompNalOtr
    {
        /// <summary>
        /// All three values, including MontoTotal, are kept as attribute text without parsing. A
        /// missing attribute leaves the property null.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "CFD_CBB_NumFol")]
        public string CFD_CBB_NumFol { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "RFC")]
        public string RFC { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "MontoTotal")]
        public string MontoTotal { get; set; }

        public class FieldName
        {
            public const string ID = "NUM_DOC";
            public const string CFD_CBB_NumFol = "CFD_CBB_NumFol";
            public const string RFC = "RFC";
            public const string MontoTotal = "MontoTotal";
        }
    }
}

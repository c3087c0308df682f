/*
 * Maps one CompNal element of the PolizasPeriodo 1_3 namespace, collected in Transaccion's CompNal
 * list. It has three string attributes, and FieldName keys match them plus ID as "NUM_DOC".
 */
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    [System.Xml.Serialization.XmlRoot(ElementName = "CompNal", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class CompNal
    {
        /// <summary>
        /// UUID_CFDI is read as plain text, not as a Guid, so its format is not checked during
        /// deserialization.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "UUID_CFDI")]
        public string UUID_CFDI { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "RFC")]
        public string RFC { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "MontoTotal")]
        public string MontoTotal { get; set; }

        public class FieldName
        {
            public const string ID = "NUM_DOC";
            public const string UUID_CFDI = "UUID_CFDI";
            public const string RFC = "RFC";
            public const string MontoTotal = "MontoTotal";
        }
    }
}

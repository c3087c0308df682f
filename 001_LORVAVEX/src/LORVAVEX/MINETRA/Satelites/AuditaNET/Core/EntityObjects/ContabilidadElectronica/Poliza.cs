/*
 * Maps one Poliza element of the PolizasPeriodo 1_3 namespace. Polizas collects these in its
 * Poliza list, and each Poliza in turn holds its own Transaccion entries. The three descriptive
 * values are string attributes, with FieldName keys matching them plus ID as "NUM_DOC".
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    [System.Xml.Serialization.XmlRoot(ElementName = "Poliza", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class Poliza
    {
        /// <summary>
        /// Flattened list: each Transaccion is a direct sibling child of Poliza, with no wrapping
        /// element, written in list order.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "Transaccion", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<Transaccion> Transaccion { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "NumUnIdenPol")]
        public string NumUnIdenPol { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Fecha")]
        public string Fecha { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Concepto")]
        public string Concepto { get; set; }

        public class FieldName
        {
            public const string ID = "NUM_DOC";
            public const string NumUnIdenPol = "NumUnIdenPol";
            public const string Fecha = "Fecha";
            public const string Concepto = "Concepto";
        }
    }
}

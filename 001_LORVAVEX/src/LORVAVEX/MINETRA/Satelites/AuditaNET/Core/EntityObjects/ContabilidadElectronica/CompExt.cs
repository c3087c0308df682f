/*
 * Maps one CompExt element of the PolizasPeriodo 1_3 namespace, collected in Transaccion's CompExt
 * list. It carries two string attributes and a FieldName key set.
 */
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    [System.Xml.Serialization.XmlRoot(ElementName = "CompExt", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class CompExt
    {
        /// <summary>
        /// NumFactExt and MontoTotal are kept as raw attribute text. MontoTotal is not read as a
        /// number, and an absent attribute leaves null.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "NumFactExt")]
        public string NumFactExt { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "MontoTotal")]
        public string MontoTotal { get; set; }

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

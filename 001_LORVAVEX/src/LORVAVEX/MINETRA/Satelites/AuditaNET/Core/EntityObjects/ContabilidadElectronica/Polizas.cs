/*
 * Maps the root of a PolizasPeriodo 1_3 document for XmlSerializer. Data nests as Polizas, then
 * Poliza, then Transaccion, then the CompNal, CompNalOtr, CompExt, Cheque, Transferencia and
 * OtrMetodoPago entries. Header values, including the TipoSolicitud, NumOrden and NumTramite
 * request values and the Sello and certificate values, are string attributes on this root.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    /// <summary>
    /// These root element name and namespace settings take effect because this type is the one
    /// given to the serializer for the whole document.
    /// </summary>
    [System.Xml.Serialization.XmlRoot(ElementName = "Polizas", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
    public class Polizas
    {
        /// <summary>
        /// Flattened list: each Poliza appears as a direct child of Polizas, with no wrapping
        /// element.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "Poliza", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/PolizasPeriodo")]
        public List<Poliza> Poliza { get; set; }
        /// <summary>
        /// Declared with no namespace, unlike PLZ and Xsi, which target the xmlns namespace as
        /// prefix declarations.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "xmlns")]
        public string Xmlns { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "PLZ", Namespace = "http://www.w3.org/2000/xmlns/")]
        public string PLZ { get; set; }
        /// <summary>
        /// Binds to the xsi:schemaLocation attribute of the XMLSchema-instance namespace.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "schemaLocation", Namespace = "http://www.w3.org/2001/XMLSchema-instance")]
        public string SchemaLocation { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Version")]
        public string Version { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "RFC")]
        public string RFC { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Mes")]
        public string Mes { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Anio")]
        public string Anio { get; set; }
        /// <summary>
        /// TipoSolicitud, NumOrden and NumTramite are independent strings. A missing attribute
        /// simply leaves its property null.
        /// </summary>
        [System.Xml.Serialization.XmlAttribute(AttributeName = "TipoSolicitud")]
        public string TipoSolicitud { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "NumOrden")]
        public string NumOrden { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "NumTramite")]
        public string NumTramite { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Sello")]
        public string Sello { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "noCertificado")]
        public string NoCertificado { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "Certificado")]
        public string Certificado { get; set; }
        [System.Xml.Serialization.XmlAttribute(AttributeName = "xsi", Namespace = "http://www.w3.org/2000/xmlns/")]
        public string Xsi { get; set; }

        /// <summary>
        /// Holds ID as "NUM_DOC" plus ten keys for the data attributes. There are no keys for
        /// Xmlns, PLZ, Xsi or SchemaLocation.
        /// </summary>
        public class FieldName
        {
            public const string ID = "NUM_DOC";
            public const string Version = "Version";
            public const string RFC = "RFC";
            public const string Mes = "Mes";
            public const string Anio = "Anio";
            public const string TipoSolicitud = "TipoSolicitud";
            public const string NumOrden = "NumOrden";
            public const string NumTramite = "NumTramite";
            public const string Sello = "Sello";
            public const string noCertificado = "noCertificado";
            public const string Certificado = "Certificado";
        }
    }
}

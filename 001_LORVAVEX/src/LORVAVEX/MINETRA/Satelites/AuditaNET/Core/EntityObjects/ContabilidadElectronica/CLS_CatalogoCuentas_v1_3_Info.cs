/*
 * Maps an account catalogue XML document in the CatalogoCuentas 1_3 namespace onto plain objects
 * for XmlSerializer. Catalogo is the document root. Its header values are XML attributes, and its
 * Ctas entries are repeated child elements, each carrying one entry's values as attributes. Both
 * nested types also hold an Id property and a FieldName set of string keys. Neither is bound to
 * any XML attribute.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    /// <summary>
    /// Only groups Catalogo and Ctas. It has no members of its own, so the serializer is given
    /// Catalogo (or Ctas) directly, not this outer type.
    /// </summary>
    public class CLS_CatalogoCuentas_v1_3_Info
    {
        /// <summary>
        /// These root name and namespace settings apply only when Catalogo is the object handed to
        /// the serializer.
        /// </summary>
        [System.Xml.Serialization.XmlRoot(ElementName = "Catalogo", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/CatalogoCuentas")]
        public class Catalogo
        {   
            /// <summary>
            /// XmlElement on a list flattens it. Each item becomes a sibling Ctas element directly
            /// inside Catalogo, with no wrapping element, written in list order.
            /// </summary>
            [System.Xml.Serialization.XmlElement(ElementName = "Ctas", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/CatalogoCuentas")]
            public List<Ctas> Ctas { get; set; }
            /// <summary>
            /// Header values are kept as attribute text with no parsing, so a year such as "2024"
            /// stays a string. A missing attribute leaves the property null.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Anio")]
            public string Anio { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Mes")]
            public string Mes { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "RFC")]
            public string RFC { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Version")]
            public string Version { get; set; }
            /// <summary>
            /// Binds to the xsi:schemaLocation attribute of the XMLSchema-instance namespace, not
            /// to a plain schemaLocation attribute.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute(AttributeName = "schemaLocation", Namespace = "http://www.w3.org/2001/XMLSchema-instance")]
            public string SchemaLocation { get; set; }
            /// <summary>
            /// Xsi and Catalogocuentas target the xmlns namespace, so they map to prefix
            /// declarations rather than to data attributes.
            /// </summary>
            [System.Xml.Serialization.XmlAttribute(AttributeName = "xsi", Namespace = "http://www.w3.org/2000/xmlns/")]
            public string Xsi { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "catalogocuentas", Namespace = "http://www.w3.org/2000/xmlns/")]
            public string Catalogocuentas { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "noCertificado")]
            public string NoCertificado { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Certificado")]
            public string Certificado { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Sello")]
            public string Sello { get; set; }
            /// <summary>
            /// XMLSAT and Id carry no Xml attribute. XmlSerializer therefore handles them as child
            /// elements named XMLSAT and Id in Catalogo's namespace.
            /// </summary>
            public string XMLSAT { get; set; }
            public int Id { get; set; }

            /// <summary>
            /// The keys here do not always match the XML names. AnioSAT and MesSAT differ from the
            /// Anio and Mes attributes, and Id holds "NUM_DOC".
            /// </summary>
            public class FieldName
            {
                public const string Id = "NUM_DOC";
                public const string AnioSAT = "AnioSAT";
                public const string MesSAT = "MesSAT";
                public const string RFC = "RFC";
                public const string Version = "Version";
                public const string noCertificado = "noCertificado";
                public const string Certificado = "Certificado";
                public const string Sello = "Sello";
                public const string XMLSAT = "XMLSAT";
            }
        }
        /// <summary>
        /// Inside Catalogo, the XmlElement on Catalogo.Ctas sets the element name and namespace.
        /// This root setting matters only when Ctas is serialized alone.
        /// </summary>
        [System.Xml.Serialization.XmlRoot(ElementName = "Ctas", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/CatalogoCuentas")]
        public class Ctas
        {
            [System.Xml.Serialization.XmlAttribute(AttributeName = "CodAgrup")]
            public string CodAgrup { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Desc")]
            public string Desc { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Natur")]
            public string Natur { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "Nivel")]
            public string Nivel { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "NumCta")]
            public string NumCta { get; set; }
            [System.Xml.Serialization.XmlAttribute(AttributeName = "SubCtaDe")]
            public string SubCtaDe { get; set; }
            /// <summary>
            /// Like Catalogo.Id, this has no Xml attribute, so it is treated as a child element
            /// named Id.
            /// </summary>
            public int Id { get; set; }
            /// <summary>
            /// Id shares the value "NUM_DOC" with Catalogo.FieldName.Id.
            /// </summary>
            public class FieldName
            {
                public const string Id = "NUM_DOC";
                public const string CodAgrup = "CodAgrup";
                public const string Desc = "Desc";
                public const string Natur = "Natur";
                public const string Nivel = "Nivel";
                public const string NumCta = "NumCta";
                public const string SubCtaDe = "SubCtaDe";
            }
        }
    }
}

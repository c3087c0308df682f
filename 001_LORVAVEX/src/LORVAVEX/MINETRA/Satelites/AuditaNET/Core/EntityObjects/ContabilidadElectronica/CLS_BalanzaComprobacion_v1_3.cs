/*
 * Defines the XmlSerializer shape of a Balanza document in version 1.3 of the SAT electronic
 * accounting schema. The Balanza root holds its header values as XML attributes and its accounts
 * as repeated Ctas child elements, while the outer class only groups the two types. Every value is
 * held as a string, so it is written and read verbatim with no numeric or date formatting. Each
 * nested class also carries a FieldName table of constant names, some of which differ from the XML
 * names.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ContabilidadElectronica
{
    public class CLS_BalanzaComprobacion_v1_3
    {
        public CLS_BalanzaComprobacion_v1_3() { }

        /// <summary>
        /// Serializing writes a root named Balanza in this namespace. Deserializing requires the
        /// input root to have the same name and namespace, or XmlSerializer rejects it.
        /// </summary>
        [XmlRootAttribute("Balanza", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/BalanzaComprobacion")]
        public class Balanza
        {
            public Balanza()
            {

            }

            /// <summary>
            /// Stays null until it is set or filled by deserialization. A null list writes no Ctas
            /// elements, so readers must allow for null.
            /// </summary>
            private List<Ctas> _Ctas;
            private string _Anio;
            private string _Mes;
            private string _TipoEnvio;
            private string _RFC;
            private string _Version;
            private string _SchemaLocation;
            private string _Xsi;
            private string _BCE;
            private string _NoCertificado;
            private string _Certificado;
            private string _Sello;
            private string _XMLSAT;
            private int _Id;

            /// <summary>
            /// XmlElement on a List writes one Ctas element per item directly under Balanza, with
            /// no wrapper, so three accounts give three sibling Ctas elements.
            /// </summary>
            [XmlElementAttribute("Ctas", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/BalanzaComprobacion")]
            public List<Ctas> Ctas
            {
                get { return _Ctas; }
                set { _Ctas = value; }
            }

            /// <summary>
            /// A null header string leaves its attribute out of the output, because XmlSerializer
            /// skips null attributes.
            /// </summary>
            [XmlAttributeAttribute(AttributeName = "Anio")]
            public string Anio
            {
                get { return _Anio; }
                set { _Anio = value; }
            }

            [XmlAttributeAttribute(AttributeName = "Mes")]
            public string Mes
            {
                get { return _Mes; }
                set { _Mes = value; }
            }

            [XmlAttributeAttribute(AttributeName = "TipoEnvio")]
            public string TipoEnvio
            {
                get { return _TipoEnvio; }
                set { _TipoEnvio = value; }
            }

            [XmlAttributeAttribute(AttributeName = "RFC")]
            public string RFC
            {
                get { return _RFC; }
                set { _RFC = value; }
            }

            [XmlAttributeAttribute(AttributeName = "Version")]
            public string Version
            {
                get { return _Version; }
                set { _Version = value; }
            }

            /// <summary>
            /// Written as xsi:schemaLocation. The string passes through unchanged, so it must
            /// already hold the namespace and location pairs.
            /// </summary>
            [XmlAttributeAttribute(AttributeName = "schemaLocation", Namespace = "http://www.w3.org/2001/XMLSchema-instance")]
            public string SchemaLocation
            {
                get { return _SchemaLocation; }
                set { _SchemaLocation = value; }
            }

            [XmlAttributeAttribute(AttributeName = "xsi", Namespace = "http://www.w3.org/2000/xmlns/")]
            public string Xsi
            {
                get { return _Xsi; }
                set { _Xsi = value; }
            }

            [XmlAttributeAttribute(AttributeName = "BCE", Namespace = "http://www.w3.org/2000/xmlns/")]
            public string BCE
            {
                get { return _BCE; }
                set { _BCE = value; }
            }

            /// <summary>
            /// The XML name begins with a lowercase n, while Certificado and Sello begin with a
            /// capital. XML names are case-sensitive, so an input attribute spelled NoCertificado
            /// would not bind here.
            /// </summary>
            [XmlAttributeAttribute(AttributeName = "noCertificado")]
            public string NoCertificado
            {
                get { return _NoCertificado; }
                set { _NoCertificado = value; }
            }

            [XmlAttributeAttribute(AttributeName = "Certificado")]
            public string Certificado
            {
                get { return _Certificado; }
                set { _Certificado = value; }
            }

            [XmlAttributeAttribute(AttributeName = "Sello")]
            public string Sello
            {
                get { return _Sello; }
                set { _Sello = value; }
            }

            /// <summary>
            /// XMLSAT and Id carry no Xml attribute, so XmlSerializer writes them as child elements
            /// of Balanza. Id, being an int, is always written, as 0 when unset.
            /// </summary>
            public string XMLSAT
            {
                get { return _XMLSAT; }
                set { _XMLSAT = value; }
            }

            public int Id
            {
                get { return _Id; }
                set { _Id = value; }
            }

            /// <summary>
            /// Holds names for the same values outside XML. AnioSAT and MesSAT differ from the Anio
            /// and Mes attribute names, Id maps to NUM_DOC, and there are no entries for
            /// SchemaLocation, Xsi or BCE.
            /// </summary>
            public class FieldName
            {
                public const string Id = "NUM_DOC";
                public const string AnioSAT = "AnioSAT";
                public const string MesSAT = "MesSAT";
                public const string TipoEnvio = "TipoEnvio";
                public const string RFC = "RFC";
                public const string Version = "Version";
                public const string noCertificado = "noCertificado";
                public const string Certificado = "Certificado";
                public const string Sello = "Sello";
                public const string XMLSAT = "XMLSAT";
            }
        }

        /// <summary>
        /// This XmlRoot applies only when a Ctas object is serialized on its own. Inside Balanza,
        /// the XmlElement on the list decides the element name.
        /// </summary>
        [XmlRootAttribute("Ctas", Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/BalanzaComprobacion")]
        public class Ctas
        {
            public Ctas() { }

            /// <summary>
            /// Holds one account line. Because the amounts are strings, SaldoFin is neither checked
            /// nor computed from SaldoIni, Debe and Haber.
            /// </summary>
            private string _NumCta;
            private string _SaldoIni;
            private string _Debe;
            private string _Haber;
            private string _SaldoFin;
            private int _Id;

            [XmlAttributeAttribute(AttributeName = "NumCta")]
            public string NumCta
            {
                get { return _NumCta; }
                set { _NumCta = value; }
            }

            [XmlAttributeAttribute(AttributeName = "SaldoIni")]
            public string SaldoIni
            {
                get { return _SaldoIni; }
                set { _SaldoIni = value; }
            }

            [XmlAttributeAttribute(AttributeName = "Debe")]
            public string Debe
            {
                get { return _Debe; }
                set { _Debe = value; }
            }

            [XmlAttributeAttribute(AttributeName = "Haber")]
            public string Haber
            {
                get { return _Haber; }
                set { _Haber = value; }
            }

            [XmlAttributeAttribute(AttributeName = "SaldoFin")]
            public string SaldoFin
            {
                get { return _SaldoFin; }
                set { _SaldoFin = value; }
            }

            /// <summary>
            /// Like the Balanza Id, this has no Xml attribute and is written as a child element of
            /// each Ctas, with 0 when unset.
            /// </summary>
            public int Id
            {
                get { return _Id; }
                set { _Id = value; }
            }
            /// <summary>
            /// These names match the XML attribute names except Id, which maps to NUM_DOC.
            /// </summary>
            public class FieldName
            {
                public const string Id = "NUM_DOC";
                public const string NumCta = "NumCta";
                public const string SaldoIni = "SaldoIni";
                public const string Debe = "Debe";
                public const string Haber = "Haber";
                public const string SaldoFin = "SaldoFin";
            }
        }
    }
}

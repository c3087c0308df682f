// Stand-in for the CFDI library CFDlibSerializer (not served): the CFDI 3.2 entity classes (namespace
// http://www.sat.gob.mx/cfd/3), written from the SAT schema's element and attribute names, with only the members
// that 001 uses. They are read from real CFDI 3.2 XML with XmlSerializer.
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;

namespace CFDlibSerializer.Entities.Cfd32
{
    [XmlRoot("Comprobante", Namespace = Comprobante.Ns)]
    [XmlType(Namespace = Comprobante.Ns)]
    public class Comprobante
    {
        public const string Ns = "http://www.sat.gob.mx/cfd/3";

        public ComprobanteEmisor Emisor { get; set; }
        public ComprobanteReceptor Receptor { get; set; }
        [XmlArrayItem("Concepto")]
        public List<ComprobanteConcepto> Conceptos { get; set; }
        public ComprobanteImpuestos Impuestos { get; set; }
        public ComprobanteComplemento Complemento { get; set; }

        [XmlAttribute] public string version { get; set; }
        [XmlAttribute] public string serie { get; set; }
        [XmlAttribute] public string folio { get; set; }
        [XmlAttribute] public DateTime fecha { get; set; }
        [XmlAttribute] public string formaDePago { get; set; }
        [XmlAttribute] public string noCertificado { get; set; }
        [XmlAttribute] public string condicionesDePago { get; set; }
        [XmlAttribute] public decimal subTotal { get; set; }
        [XmlAttribute] public decimal descuento { get; set; }
        [XmlAttribute] public string TipoCambio { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        [XmlAttribute] public decimal total { get; set; }
        [XmlAttribute] public ComprobanteTipoDeComprobante tipoDeComprobante { get; set; }
        [XmlAttribute] public string metodoDePago { get; set; }
        [XmlAttribute] public string LugarExpedicion { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public enum ComprobanteTipoDeComprobante { ingreso, egreso, traslado }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteEmisor
    {
        public t_UbicacionFiscal DomicilioFiscal { get; set; }
        [XmlElement("RegimenFiscal")]
        public List<ComprobanteEmisorRegimenFiscal> RegimenFiscal { get; set; }
        [XmlAttribute] public string rfc { get; set; }
        [XmlAttribute] public string nombre { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteEmisorRegimenFiscal
    {
        [XmlAttribute] public string Regimen { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteReceptor
    {
        public t_Ubicacion Domicilio { get; set; }
        [XmlAttribute] public string rfc { get; set; }
        [XmlAttribute] public string nombre { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class t_Ubicacion
    {
        [XmlAttribute] public string calle { get; set; }
        [XmlAttribute] public string noExterior { get; set; }
        [XmlAttribute] public string noInterior { get; set; }
        [XmlAttribute] public string colonia { get; set; }
        [XmlAttribute] public string localidad { get; set; }
        [XmlAttribute] public string referencia { get; set; }
        [XmlAttribute] public string municipio { get; set; }
        [XmlAttribute] public string estado { get; set; }
        [XmlAttribute] public string pais { get; set; }
        [XmlAttribute] public string codigoPostal { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class t_UbicacionFiscal
    {
        [XmlAttribute] public string calle { get; set; }
        [XmlAttribute] public string noExterior { get; set; }
        [XmlAttribute] public string noInterior { get; set; }
        [XmlAttribute] public string colonia { get; set; }
        [XmlAttribute] public string localidad { get; set; }
        [XmlAttribute] public string referencia { get; set; }
        [XmlAttribute] public string municipio { get; set; }
        [XmlAttribute] public string estado { get; set; }
        [XmlAttribute] public string pais { get; set; }
        [XmlAttribute] public string codigoPostal { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteConcepto
    {
        [XmlAttribute] public decimal cantidad { get; set; }
        [XmlAttribute] public string unidad { get; set; }
        [XmlAttribute] public string noIdentificacion { get; set; }
        [XmlAttribute] public string descripcion { get; set; }
        [XmlAttribute] public decimal valorUnitario { get; set; }
        [XmlAttribute] public decimal importe { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteImpuestos
    {
        [XmlArrayItem("Retencion")]
        public List<ComprobanteImpuestosRetencion> Retenciones { get; set; }
        [XmlArrayItem("Traslado")]
        public List<ComprobanteImpuestosTraslado> Traslados { get; set; }
        [XmlAttribute] public decimal totalImpuestosRetenidos { get; set; }
        [XmlAttribute] public decimal totalImpuestosTrasladados { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public enum ComprobanteImpuestosRetencionImpuesto { ISR, IVA }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteImpuestosRetencion
    {
        [XmlAttribute] public ComprobanteImpuestosRetencionImpuesto impuesto { get; set; }
        [XmlAttribute] public decimal importe { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public enum ComprobanteImpuestosTrasladoImpuesto { IVA, IEPS }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteImpuestosTraslado
    {
        [XmlAttribute] public ComprobanteImpuestosTrasladoImpuesto impuesto { get; set; }
        [XmlAttribute] public decimal tasa { get; set; }
        [XmlAttribute] public decimal importe { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteComplemento
    {
        [XmlAnyElement]
        public List<XmlElement> Any { get; set; }
    }
}

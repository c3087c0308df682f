// Stand-in for the CFDI library CFDlibSerializer (not served): the CFDI 4.0 entity classes (namespace
// http://www.sat.gob.mx/cfd/4), written from the SAT schema's element and attribute names, with only the members
// that 001 uses. They are read from real CFDI 4.0 XML with XmlSerializer.
using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;

namespace CFDlibSerializer.Entities.Cfd40
{
    [XmlRoot("Comprobante", Namespace = Comprobante.Ns)]
    [XmlType(Namespace = Comprobante.Ns)]
    public class Comprobante
    {
        public const string Ns = "http://www.sat.gob.mx/cfd/4";

        public ComprobanteInformacionGlobal InformacionGlobal { get; set; }
        [XmlElement("CfdiRelacionados")]
        public List<ComprobanteCfdiRelacionados> CfdiRelacionados { get; set; }
        public ComprobanteEmisor Emisor { get; set; }
        public ComprobanteReceptor Receptor { get; set; }
        [XmlArrayItem("Concepto")]
        public List<ComprobanteConcepto> Conceptos { get; set; }
        public ComprobanteImpuestos Impuestos { get; set; }
        public ComprobanteComplemento Complemento { get; set; }

        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string Serie { get; set; }
        [XmlAttribute] public string Folio { get; set; }
        [XmlAttribute] public DateTime Fecha { get; set; }
        [XmlAttribute] public string FormaPago { get; set; }
        [XmlAttribute] public string NoCertificado { get; set; }
        [XmlAttribute] public string CondicionesDePago { get; set; }
        [XmlAttribute] public decimal SubTotal { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        [XmlAttribute] public decimal TipoCambio { get; set; }
        [XmlAttribute] public decimal Total { get; set; }
        [XmlAttribute] public string TipoDeComprobante { get; set; }
        [XmlAttribute] public string MetodoPago { get; set; }
        [XmlAttribute] public string LugarExpedicion { get; set; }
        [XmlAttribute] public string Exportacion { get; set; }
        [XmlAttribute] public string Confirmacion { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteInformacionGlobal
    {
        [XmlAttribute] public string Periodicidad { get; set; }
        [XmlAttribute] public string Meses { get; set; }
        [XmlAttribute("Año")] public short Año { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteCfdiRelacionados
    {
        [XmlElement("CfdiRelacionado")]
        public List<ComprobanteCfdiRelacionadosCfdiRelacionado> CfdiRelacionado { get; set; }
        [XmlAttribute] public string TipoRelacion { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteCfdiRelacionadosCfdiRelacionado
    {
        [XmlAttribute] public string UUID { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteEmisor
    {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string RegimenFiscal { get; set; }
        [XmlAttribute] public string FacAtrAdquirente { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteReceptor
    {
        [XmlAttribute] public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string DomicilioFiscalReceptor { get; set; }
        [XmlAttribute] public string RegimenFiscalReceptor { get; set; }
        [XmlAttribute] public string UsoCFDI { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteConcepto
    {
        public ComprobanteConceptoImpuestos Impuestos { get; set; }
        public ComprobanteConceptoACuentaTerceros ACuentaTerceros { get; set; }
        [XmlAttribute] public string ClaveProdServ { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlAttribute] public string ObjetoImp { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteConceptoACuentaTerceros
    {
        [XmlAttribute] public string RfcACuentaTerceros { get; set; }
        [XmlAttribute] public string NombreACuentaTerceros { get; set; }
        [XmlAttribute] public string RegimenFiscalACuentaTerceros { get; set; }
        [XmlAttribute] public string DomicilioFiscalACuentaTerceros { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteConceptoImpuestos
    {
        [XmlArrayItem("Traslado")]
        public List<ComprobanteConceptoImpuestosTraslado> Traslados { get; set; }
        [XmlArrayItem("Retencion")]
        public List<ComprobanteConceptoImpuestosRetencion> Retenciones { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteConceptoImpuestosTraslado
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteConceptoImpuestosRetencion
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteImpuestos
    {
        [XmlArrayItem("Retencion")]
        public List<ComprobanteImpuestosRetencion> Retenciones { get; set; }
        [XmlArrayItem("Traslado")]
        public List<ComprobanteImpuestosTraslado> Traslados { get; set; }
        [XmlAttribute] public decimal TotalImpuestosRetenidos { get; set; }
        [XmlAttribute] public decimal TotalImpuestosTrasladados { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteImpuestosRetencion
    {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteImpuestosTraslado
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = Comprobante.Ns)]
    public class ComprobanteComplemento
    {
        [XmlAnyElement]
        public XmlElement[] Any { get; set; }
    }
}

// Stand-in for the CFDI library CFDLib (not served): the payroll complement 1.2 entities (namespace
// http://www.sat.gob.mx/nomina12), written from the SAT schema's element and attribute names, with only the members
// that 001 uses. They are read from the nomina12:Nomina node of a real CFDI with XmlSerializer.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace CFDLib.Entities.Complementos.Nomina12
{
    [XmlRoot("Nomina", Namespace = NominaEntity.Ns)]
    [XmlType(Namespace = NominaEntity.Ns)]
    public class NominaEntity
    {
        public const string Ns = "http://www.sat.gob.mx/nomina12";

        public EmisorEntity Emisor { get; set; }
        public ReceptorEntity Receptor { get; set; }
        public PercepcionesEntity Percepciones { get; set; }
        public DeduccionesEntity Deducciones { get; set; }
        [XmlArrayItem("OtroPago")]
        public List<OtroPagoEntity> OtrosPagos { get; set; }
        [XmlArrayItem("Incapacidad")]
        public List<IncapacidadEntity> Incapacidades { get; set; }

        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string TipoNomina { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaPago { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaInicialPago { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaFinalPago { get; set; }
        [XmlAttribute] public decimal NumDiasPagados { get; set; }
        [XmlAttribute] public decimal TotalPercepciones { get; set; }
        [XmlAttribute] public decimal TotalDeducciones { get; set; }
        [XmlAttribute] public decimal TotalOtrosPagos { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class EmisorEntity
    {
        public EntidadSNCFEntity EntidadSNCF { get; set; }
        [XmlAttribute] public string Curp { get; set; }
        [XmlAttribute] public string RegistroPatronal { get; set; }
        [XmlAttribute] public string RfcPatronOrigen { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class EntidadSNCFEntity
    {
        [XmlAttribute] public string OrigenRecurso { get; set; }
        [XmlAttribute] public decimal MontoRecursoPropio { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class ReceptorEntity
    {
        [XmlElement("SubContratacion")]
        public List<SubContratacionEntity> SubContrataciones { get; set; }
        [XmlAttribute] public string Curp { get; set; }
        [XmlAttribute] public string NumSeguridadSocial { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaInicioRelLaboral { get; set; }
        [XmlAttribute("Antigüedad")] public string Antigüedad { get; set; }
        [XmlAttribute] public string TipoContrato { get; set; }
        [XmlAttribute] public string Sindicalizado { get; set; }
        [XmlAttribute] public string TipoJornada { get; set; }
        [XmlAttribute] public string TipoRegimen { get; set; }
        [XmlAttribute] public string NumEmpleado { get; set; }
        [XmlAttribute] public string Departamento { get; set; }
        [XmlAttribute] public string Puesto { get; set; }
        [XmlAttribute] public string RiesgoPuesto { get; set; }
        [XmlAttribute] public string PeriodicidadPago { get; set; }
        [XmlAttribute] public string Banco { get; set; }
        [XmlAttribute] public string CuentaBancaria { get; set; }
        [XmlAttribute] public decimal SalarioBaseCotApor { get; set; }
        [XmlAttribute] public decimal SalarioDiarioIntegrado { get; set; }
        [XmlAttribute] public string ClaveEntFed { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class SubContratacionEntity
    {
        [XmlAttribute] public string RfcLabora { get; set; }
        [XmlAttribute] public decimal PorcentajeTiempo { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class PercepcionesEntity
    {
        [XmlElement("Percepcion")]
        public List<PercepcionEntity> Percepciones { get; set; }
        public JubilacionPensionRetiroEntity JubilacionPensionRetiro { get; set; }
        public SeparacionIndemnizacionEntity SeparacionIndemnizacion { get; set; }
        [XmlAttribute] public decimal TotalSueldos { get; set; }
        [XmlAttribute] public decimal TotalSeparacionIndemnizacion { get; set; }
        [XmlAttribute] public decimal TotalJubilacionPensionRetiro { get; set; }
        [XmlAttribute] public decimal TotalGravado { get; set; }
        [XmlAttribute] public decimal TotalExento { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class PercepcionEntity
    {
        public AccionesOTitulosEntity AccionesOTitulos { get; set; }
        [XmlElement("HorasExtra")]
        public List<HorasExtraEntity> HorasExtra { get; set; }
        [XmlAttribute] public string TipoPercepcion { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        [XmlAttribute] public decimal ImporteGravado { get; set; }
        [XmlAttribute] public decimal ImporteExento { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class AccionesOTitulosEntity
    {
        [XmlAttribute] public decimal ValorMercado { get; set; }
        [XmlAttribute] public decimal PrecioAlOtorgarse { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class HorasExtraEntity
    {
        [XmlAttribute] public int Dias { get; set; }
        [XmlAttribute] public string TipoHoras { get; set; }
        [XmlAttribute] public int HorasExtra { get; set; }
        [XmlAttribute] public decimal ImportePagado { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class JubilacionPensionRetiroEntity
    {
        [XmlAttribute] public decimal TotalUnaExhibicion { get; set; }
        [XmlAttribute] public decimal TotalParcialidad { get; set; }
        [XmlAttribute] public decimal MontoDiario { get; set; }
        [XmlAttribute] public decimal IngresoAcumulable { get; set; }
        [XmlAttribute] public decimal IngresoNoAcumulable { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class SeparacionIndemnizacionEntity
    {
        [XmlAttribute] public decimal TotalPagado { get; set; }
        [XmlAttribute("NumAñosServicio")] public int NumAñosServicio { get; set; }
        [XmlAttribute] public decimal UltimoSueldoMensOrd { get; set; }
        [XmlAttribute] public decimal IngresoAcumulable { get; set; }
        [XmlAttribute] public decimal IngresoNoAcumulable { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class DeduccionesEntity
    {
        [XmlElement("Deduccion")]
        public List<DeduccionEntity> Deducciones { get; set; }
        [XmlAttribute] public decimal TotalOtrasDeducciones { get; set; }
        [XmlAttribute] public decimal TotalImpuestosRetenidos { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class DeduccionEntity
    {
        [XmlAttribute] public string TipoDeduccion { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class OtroPagoEntity
    {
        public SubsidioAlEmpleoEntity SubsidioAlEmpleo { get; set; }
        public CompensacionSaldosAFavorEntity CompensacionSaldosAFavor { get; set; }
        [XmlAttribute] public string TipoOtroPago { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class SubsidioAlEmpleoEntity
    {
        [XmlAttribute] public decimal SubsidioCausado { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class CompensacionSaldosAFavorEntity
    {
        [XmlAttribute] public decimal SaldoAFavor { get; set; }
        [XmlAttribute("Año")] public int Año { get; set; }
        [XmlAttribute] public decimal RemanenteSalFav { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class IncapacidadEntity
    {
        [XmlAttribute] public int DiasIncapacidad { get; set; }
        [XmlAttribute] public string TipoIncapacidad { get; set; }
        [XmlAttribute] public decimal ImporteMonetario { get; set; }
    }
}

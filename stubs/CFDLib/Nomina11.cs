// Stand-in for the CFDI library CFDLib (not served): the payroll complement 1.1 entities (namespace
// http://www.sat.gob.mx/nomina), written from the SAT schema's element and attribute names, with only the members
// that 001 uses. They are read from the nomina:Nomina node of a real CFDI with XmlSerializer.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace CFDLib.Entities
{
    [XmlRoot("Nomina", Namespace = NominaEntity.Ns)]
    [XmlType(Namespace = NominaEntity.Ns)]
    public class NominaEntity
    {
        public const string Ns = "http://www.sat.gob.mx/nomina";

        [XmlElement("Percepciones")]
        public PercepcionesEntity PercepcionesEntity { get; set; }
        [XmlElement("Deducciones")]
        public DeduccionesEntity DeduccionesEntity { get; set; }
        [XmlArray("Incapacidades"), XmlArrayItem("Incapacidad")]
        public List<IncapacidadEntity> IncapacidadEntity { get; set; }
        [XmlArray("HorasExtras"), XmlArrayItem("HorasExtra")]
        public List<HoraExtraEntity> HorasExtraEntity { get; set; }

        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string RegistroPatronal { get; set; }
        [XmlAttribute] public string NumEmpleado { get; set; }
        [XmlAttribute("CURP")] public string Curp { get; set; }
        [XmlAttribute] public int TipoRegimen { get; set; }
        [XmlAttribute] public string NumSeguridadSocial { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaPago { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaInicialPago { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaFinalPago { get; set; }
        [XmlAttribute] public decimal NumDiasPagados { get; set; }
        [XmlAttribute] public string Departamento { get; set; }
        [XmlAttribute("CLABE")] public string Clabe { get; set; }
        [XmlAttribute] public string Banco { get; set; }
        [XmlAttribute(DataType = "date")] public DateTime FechaInicioRelLaboral { get; set; }
        [XmlAttribute] public int Antiguedad { get; set; }
        [XmlAttribute] public string Puesto { get; set; }
        [XmlAttribute] public string TipoContrato { get; set; }
        [XmlAttribute] public string TipoJornada { get; set; }
        [XmlAttribute] public string PeriodicidadPago { get; set; }
        [XmlAttribute("SalarioBaseCotApor")] public decimal SalarioBaseCotApoor { get; set; }
        [XmlAttribute] public string RiesgoPuesto { get; set; }
        [XmlAttribute] public decimal SalarioDiarioIntegrado { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class PercepcionesEntity
    {
        [XmlElement("Percepcion")]
        public List<PercepcionEntity> PersepcionEntity { get; set; }
        [XmlAttribute] public decimal TotalGravado { get; set; }
        [XmlAttribute] public decimal TotalExento { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class PercepcionEntity
    {
        [XmlAttribute] public string TipoPercepcion { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        [XmlAttribute] public decimal ImporteGravado { get; set; }
        [XmlAttribute] public decimal ImporteExento { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class DeduccionesEntity
    {
        [XmlElement("Deduccion")]
        public List<DeduccionEntity> DeduccionEntity { get; set; }
        [XmlAttribute] public decimal TotalGravado { get; set; }
        [XmlAttribute] public decimal TotalExento { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class DeduccionEntity
    {
        [XmlAttribute] public string TipoDeduccion { get; set; }
        [XmlAttribute] public string Clave { get; set; }
        [XmlAttribute] public string Concepto { get; set; }
        [XmlAttribute] public decimal ImporteGravado { get; set; }
        [XmlAttribute] public decimal ImporteExento { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class IncapacidadEntity
    {
        [XmlAttribute] public decimal DiasIncapacidad { get; set; }
        [XmlAttribute] public int TipoIncapacidad { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
    }

    [XmlType(Namespace = NominaEntity.Ns)]
    public class HoraExtraEntity
    {
        [XmlAttribute] public int Dias { get; set; }
        [XmlAttribute] public string TipoHoras { get; set; }
        [XmlAttribute] public int HorasExtra { get; set; }
        [XmlAttribute] public decimal ImportePagado { get; set; }
    }
}

using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Registro del libro maestro de comprobantes (gMaestra).
    /// </summary>
    public class CLS_gMaestraInfo
    {
        #region Propiedades
        public int ID { get; set; }
        public int IdPDF { get; set; }
        public int AgrupacionId { get; set; }
        public int Año { get; set; }
        public string Mes { get; set; }
        public bool Cancelado { get; set; }
        public DateTime FechaTimbrado { get; set; }
        public DateTime FechaFacturacion { get; set; }
        public string Origen { get; set; }
        public string uuid { get; set; }
        public string Serie { get; set; }
        public string Folio { get; set; }
        public string RFCEmisor { get; set; }
        public string RFCReceptor { get; set; }
        public string RazonSocialEmisor { get; set; }
        public string RazonSocialReceptor { get; set; }
        public double Subtotal { get; set; }
        public double Iva { get; set; }
        public double Total { get; set; }
        public double Descuento { get; set; }
        public string XML { get; set; }
        public string TipoComprobante { get; set; }
        public string Moneda { get; set; }
        public double TipoDeCambio { get; set; }
        public string Informacion { get; set; }
        public bool IsValid { get; set; }
        public string ClaveNomina { get; set; }
        public string TipoNomina { get; set; }
        public string PeriodicidadPago { get; set; }
        public DateTime FechaPago { get; set; }
        public bool CanceladoContabilizado { get; set; }
        public string AcuseCancelado { get; set; }
        public double ISHPorcentaje { get; set; }
        public double ISHImporte { get; set; }
        public string VersionCFDI { get; set; }
        public string FormaDePago { get; set; }
        public string MetodoDePago { get; set; }
        public string LugarExpedicion { get; set; }
        public decimal MontoPago { get; set; }
        public string EstatusSAT { get; set; }
        public string FechaIniSAT { get; set; }
        public string FechaUltSAT { get; set; }
        public DateTime FechaCancelacion { get; set; }
        public string Observaciones1 { get; set; }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string AcuseCancelado { get { return "AcuseCancelado"; } }
            public virtual string AgrupacionId { get { return "AgrupacionId"; } }
            public virtual string Año { get { return "Año"; } }
            public virtual string Cancelado { get { return "Cancelado"; } }
            public virtual string CanceladoContabilizado { get { return "CanceladoContabilizado"; } }
            public virtual string ClaveNomina { get { return "ClaveNomina"; } }
            public virtual string Descripcion { get { return "Descripcion"; } }
            public virtual string Descuento { get { return "Descuento"; } }
            public virtual string EmisorCalle { get { return "EmisorCalle"; } }
            public virtual string EstatusSAT { get { return "EstatusSAT"; } }
            public virtual string FechaCambioEstatus { get { return "FechaCambioEstatus"; } }
            public virtual string FechaCancelacion { get { return "FechaCancelacion"; } }
            public virtual string FechaFacturacion { get { return "FechaFacturacion"; } }
            public virtual string FechaGeneracionPoliza { get { return "FechaGeneracionPoliza"; } }
            public virtual string FechaIniSAT { get { return "FechaIniSAT"; } }
            public virtual string FechaPago { get { return "FechaPago"; } }
            public virtual string FechaTimbrado { get { return "FechaTimbrado"; } }
            public virtual string FechaUltSAT { get { return "FechaUltSAT"; } }
            public virtual string Folio { get { return "Folio"; } }
            public virtual string FormaDePago { get { return "FormaDePago"; } }
            public virtual string ID { get { return "ID"; } }
            public virtual string ISHImporte { get { return "ISHImporte"; } }
            public virtual string ISHPorcentaje { get { return "ISHPorcentaje"; } }
            public virtual string IdPDF { get { return "IdPDF"; } }
            public virtual string IdgMaestra { get { return "IdgMaestra"; } }
            public virtual string Informacion { get { return "Informacion"; } }
            public virtual string IsValid { get { return "IsValid"; } }
            public virtual string Iva { get { return "Iva"; } }
            public virtual string LugarExpedicion { get { return "LugarExpedicion"; } }
            public virtual string Mes { get { return "Mes"; } }
            public virtual string MetodoDePago { get { return "MetodoDePago"; } }
            public virtual string Moneda { get { return "Moneda"; } }
            public virtual string MontoPago { get { return "MontoPago"; } }
            public virtual string Observaciones1 { get { return "Observaciones1"; } }
            public virtual string Observaciones2 { get { return "Observaciones2"; } }
            public virtual string Observaciones3 { get { return "Observaciones3"; } }
            public virtual string Observaciones4 { get { return "Observaciones4"; } }
            public virtual string Observaciones5 { get { return "Observaciones5"; } }
            public virtual string Origen { get { return "Origen"; } }
            public virtual string PeriodicidadPago { get { return "PeriodicidadPago"; } }
            public virtual string PolizaGenerada { get { return "PolizaGenerada"; } }
            public virtual string RFCEmisor { get { return "RFCEmisor"; } }
            public virtual string RFCReceptor { get { return "RFCReceptor"; } }
            public virtual string RazonSocialEmisor { get { return "RazonSocialEmisor"; } }
            public virtual string RazonSocialReceptor { get { return "RazonSocialReceptor"; } }
            public virtual string ReceptorCalle { get { return "ReceptorCalle"; } }
            public virtual string Serie { get { return "Serie"; } }
            public virtual string Subtotal { get { return "Subtotal"; } }
            public virtual string TipoComprobante { get { return "TipoComprobante"; } }
            public virtual string TipoDeCambio { get { return "TipoDeCambio"; } }
            public virtual string TipoNomina { get { return "TipoNomina"; } }
            public virtual string Total { get { return "Total"; } }
            public virtual string VersionCFDI { get { return "VersionCFDI"; } }
            public virtual string XML { get { return "XML"; } }
            public virtual string uuid { get { return "uuid"; } }
        }

        #endregion
    }
}

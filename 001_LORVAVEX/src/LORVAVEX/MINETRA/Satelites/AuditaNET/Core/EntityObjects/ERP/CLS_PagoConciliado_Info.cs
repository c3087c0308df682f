/*
 * Holds one payment record and the invoices it covers, storing each ERP-side value next to a
 * counterpart whose name ends in SAT, along with flags, messages and error text. The nested
 * FieldNames and FieldNames.Details classes give string keys for the payment and invoice
 * properties, so callers can use a constant instead of a literal. The type only stores data: no
 * member computes, validates or compares anything. Differences, flags and statuses hold whatever
 * the caller assigns. Facturas is the only link between the two levels and starts out null.
 */
using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    public class CLS_PagoConciliado_Info
    {
        #region FieldNames
        /// <summary>
        /// Every constant's value matches its property name except Id, which maps to "NUM_DOC", and
        /// Errores, which maps to "ErroresPago". Mapping by nameof would therefore not line up for
        /// those two. The values of const fields are copied into compiled callers, so changing one
        /// means rebuilding every caller.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// A lookup through this key reads "NUM_DOC", not "Id". The Details level uses the same
            /// key for its own Id.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string NoDocumentopago = "NoDocumentoPago";
            public const string RFCEmpresa = "RFCEmpresa";
            public const string Clave = "Clave";
            public const string RFC = "RFC";
            public const string RazonSocial = "RazonSocial";
            public const string FechaPago = "FechaPago";
            public const string FormaPago = "FormaPago";
            public const string Moneda = "Moneda";
            public const string TipoComprobante = "TipoComprobante";
            public const string OrigenComprobante = "OrigenComprobante";
            public const string TipoCambio = "TipoCambio";
            public const string MontoPago = "MontoPago";
            public const string SeriePago = "SeriePago";
            public const string FolioPago = "FolioPago";
            public const string UUIDPago = "UUIDPago";
            public const string RFCReceptorSAT = "RFCReceptorSAT";
            public const string RFCEmisorSAT = "RFCEmisorSAT";
            public const string NombreEmisorSAT = "NombreEmisorSAT";
            public const string UUIDPagoSAT = "UUIDPagoSAT";
            public const string FechaPagoSAT = "FechaPagoSAT";
            public const string FechaFacturacionSAT = "FechaFacturacionSAT";
            public const string FechaTimbradoSAT = "FechaTimbradoSAT";
            public const string MonedaSAT = "MonedaSAT";
            public const string TipoCambioSAT = "TipoCambioSAT";
            public const string MontoPagoSAT = "MontoPagoSAT";
            public const string ExisteSAT = "ExisteSAT";
            public const string DatosCorrectos = "DatosCorrectos";
            public const string ExisteEmpresa = "ExisteEmpresa";
            public const string Notificar = "Notificar";
            public const string CorreoProveedor = "CorreoProveedor";
            public const string Plantillas = "Plantillas";
            public const string Mensajes = "Mensajes";
            /// <summary>
            /// At this level the key is "ErroresPago", while FieldNames.Details.Errores is
            /// "Errores". The two levels therefore use different keys for properties with the same
            /// name.
            /// </summary>
            public const string Errores = "ErroresPago";
            public const string Obligatorio = "Obligatorio";
            public const string EstatusPagoSAT = "EstatusPagoSAT";
            public const string EstatuspagoERPEnSAT = "EstatuspagoERPEnSAT";
            public const string SustitucionPago = "SustitucionPago";
            public const string CambioEstatus = "CambioEstatus";
            public const string PagoConciliadoManual = "PagoConciliadoManual";

            /// <summary>
            /// The constructor holds no state. All members are const and are reached through the
            /// type, as in FieldNames.RFC, so an instance is never needed.
            /// </summary>
            public FieldNames()
            {

            }

            /// <summary>
            /// These keys line up with the properties of CLS_FacturaConcliada_Info. Outside code
            /// refers to them as FieldNames.Details.X. Apart from Id, each value equals its
            /// property name.
            /// </summary>
            public class Details
            {                
                public const string Id = "NUM_DOC";
                public const string IdPagoERP = "IdPagoERP";
                public const string SerieFactura = "SerieFactura";
                public const string FolioFactura = "FolioFactura";
                public const string UUIDFactura = "UUIDFactura";
                public const string MonedaDR = "MonedaDR";
                public const string TipoCambioDR = "TipoCambioDR";
                public const string MetodoPago = "MetodoPago";
                public const string Parcialidad = "Parcialidad";
                public const string Departamento = "Departamento";
                public const string ReferenciaERP = "ReferenciaERP";
                public const string FechaRegistro = "FechaRegistro";
                public const string FechaFacturacion = "FechaFacturacion";
                public const string ImporteFactura = "ImporteFactura";
                public const string ImportePagado = "ImportePagado";
                public const string SaldoFactura = "SaldoFactura";
                public const string Comentarios = "Comentarios";
                public const string UUIDFacturaSAT = "UUIDFacturaSAT";
                public const string MetodoPagoSAT = "MetodoPagoSAT";
                public const string MonedaDRSAT = "MonedaDRSAT";
                public const string TipoCambioDRSAT = "TipoCambioDRSAT";
                public const string ImportePagadoSAT = "ImportePagadoSAT";
                public const string ImporteFacturaSAT = "ImporteFacturaSAT";
                public const string DiferenciaFactura = "DiferenciaFactura";
                public const string DiferenciaPago = "DiferenciaPago";
                public const string ExisteSAT = "ExisteSAT";
                public const string DatosCorrectos = "DatosCorrectos";
                public const string ExisteEmpresa = "ExisteEmpresa";
                public const string Mensajes = "Mensajes";
                public const string Errores = "Errores";
                public const string Obligatorio = "Obligatorio";
                public const string EstatusFacturaSAT = "EstatusFacturaSAT";
                public const string EstatusFacturaERPEnSAT = "EstatusFacturaERPEnSAT";
                public const string SustitucionFactura = "SustitucionFactura";
                public const string TipoError = "TipoError";
                public const string FacturaConciliadoManual = "FacturaConciliadoManual";

                public Details()
                {

                }

            }
        }
        #endregion

        #region Constructors
        /// <summary>
        /// The constructor leaves strings and Facturas null, decimals at 0, Booleans false and
        /// DateTime values at DateTime.MinValue.
        /// </summary>
        public CLS_PagoConciliado_Info()
        {

        }
        #endregion

        #region Properties
        public Int32 Id { get; set; }
        public String NoDocumentopago { get; set; }
        public String RFCEmpresa { get; set; }
        public String Clave { get; set; }
        public String RFC { get; set; }
        public String RazonSocial { get; set; }
        /// <summary>
        /// The date fields are non-nullable. An unset date reads as DateTime.MinValue, so a missing
        /// date cannot be told apart from that value.
        /// </summary>
        public DateTime FechaPago { get; set; }
        public String FormaPago { get; set; }
        public String Moneda { get; set; }
        public String TipoComprobante { get; set; }
        public String OrigenComprobante { get; set; }
        public Decimal TipoCambio { get; set; }
        public decimal MontoPago { get; set; }
        public String SeriePago { get; set; }
        public String FolioPago { get; set; }
        public String UUIDPago { get; set; }
        public String RFCReceptorSAT { get; set; }
        public String RFCEmisorSAT { get; set; }
        public String NombreEmisorSAT { get; set; }
        public String UUIDPagoSAT { get; set; }
        public DateTime FechaPagoSAT { get; set; }
        public DateTime FechaFacturacionSAT { get; set; }
        public DateTime FechaTimbradoSAT { get; set; }
        public String MonedaSAT { get; set; }
        public decimal TipoCambioSAT { get; set; }
        /// <summary>
        /// MontoPagoSAT pairs with MontoPago by name, and TipoCambioSAT with TipoCambio. Nothing in
        /// this class compares the pairs, so any match or mismatch must be worked out by the
        /// caller.
        /// </summary>
        public decimal MontoPagoSAT { get; set; }
        /// <summary>
        /// These Booleans default to false. A record that has never been checked looks the same as
        /// one checked and found false.
        /// </summary>
        public Boolean ExisteSAT { get; set; }
        public Boolean DatosCorrectos { get; set; }
        public Boolean ExisteEmpresa { get; set; }
        public Boolean Notificar { get; set; }
        public String CorreoProveedor { get; set; }
        public String Plantillas { get; set; }
        public String Mensajes { get; set; }
        public String Errores { get; set; }
        public Boolean Obligatorio { get; set; }
        public Boolean EstatusPagoSAT { get; set; }
        public Boolean EstatuspagoERPEnSAT { get; set; }
        public Boolean SustitucionPago { get; set; }
        public Boolean CambioEstatus { get; set; }
        public Boolean PagoConciliadoManual { get; set; }

        /// <summary>
        /// Facturas is null until it is assigned. Calling Facturas.Add on a freshly constructed
        /// object throws a NullReferenceException, so assign a new list first.
        /// </summary>
        public List<CLS_FacturaConcliada_Info> Facturas { get; set; }

        /// <summary>
        /// Because the class is nested, code outside it must name it
        /// CLS_PagoConciliado_Info.CLS_FacturaConcliada_Info.
        /// </summary>
        public class CLS_FacturaConcliada_Info
        {            
            #region Constructors
            public CLS_FacturaConcliada_Info()
            {

            }
            #endregion

            #region Properties
            public Int32 Id { get; set; }
            /// <summary>
            /// IdPagoERP is a plain Int32. Nothing here keeps it equal to the parent's Id, and
            /// adding an invoice to Facturas does not set it.
            /// </summary>
            public Int32 IdPagoERP { get; set; }
            public String SerieFactura { get; set; }
            public String FolioFactura { get; set; }
            public String UUIDFactura { get; set; }
            public String MonedaDR { get; set; }
            public Decimal TipoCambioDR { get; set; }
            public String MetodoPago { get; set; }
            public String Parcialidad { get; set; }
            public String Departamento { get; set; }
            public String ReferenciaERP { get; set; }
            public DateTime FechaRegistro { get; set; }
            public DateTime FechaFacturacion { get; set; }
            /// <summary>
            /// The importe and saldo values are stored independently. SaldoFactura is not derived
            /// from ImporteFactura minus ImportePagado; it holds whatever was assigned.
            /// </summary>
            public Decimal ImporteFactura { get; set; }
            public Decimal ImportePagado { get; set; }
            public Decimal SaldoFactura { get; set; }
            public String Comentarios { get; set; }
            public String UUIDFacturaSAT { get; set; }
            public String MetodoPagoSAT { get; set; }
            public String MonedaDRSAT { get; set; }
            public Decimal TipoCambioDRSAT { get; set; }
            public Decimal ImportePagadoSAT { get; set; }
            public Decimal ImporteFacturaSAT { get; set; }
            /// <summary>
            /// DiferenciaFactura and DiferenciaPago are stored, not computed from ImporteFactura,
            /// ImportePagado or their SAT counterparts. Both stay 0 until set, even when, for
            /// example, ImporteFactura is 100 and ImporteFacturaSAT is 90.
            /// </summary>
            public Decimal DiferenciaFactura { get; set; }
            public Decimal DiferenciaPago { get; set; }
            public Boolean ExisteSAT { get; set; }
            public Boolean DatosCorrectos { get; set; }
            public Boolean ExisteEmpresa { get; set; }
            public String Mensajes { get; set; }
            public String Errores { get; set; }
            public Boolean Obligatorio { get; set; }
            public Boolean EstatusFacturaSAT { get; set; }
            public Boolean EstatusFacturaERPEnSAT { get; set; }
            public Boolean SustitucionFactura { get; set; }
            /// <summary>
            /// TipoError is a free-form string kept separately from Errores, so nothing restricts
            /// its values.
            /// </summary>
            public String TipoError { get; set; }
            public Boolean FacturaConciliadoManual { get; set; }
            #endregion
        }

        /// <summary>
        /// With default numbering, Clientes is 0 and Proveedores is 1. Inserting a member before
        /// Proveedores shifts its number, which matters wherever the value is stored as an integer.
        /// OrigenComprobante is a string, and nothing in this class ties it to this enum.
        /// </summary>
        public enum Origen
        {
            Clientes, Proveedores
        }

        #endregion
    }

}

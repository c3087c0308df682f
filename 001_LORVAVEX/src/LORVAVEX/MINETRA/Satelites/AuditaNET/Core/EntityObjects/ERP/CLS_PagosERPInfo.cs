/*
 * Carries one payment record as a plain mutable object. The empty constructor leaves every field
 * at its type default, and each property reads and writes its own backing field with no
 * validation, conversion or cross-checking between fields. The nested FieldNames class supplies
 * string constants that match the property names letter for letter, except Id, whose constant is
 * "NUM_DOC". No member computes anything, so every value, including balances and error state, has
 * to be set by whoever fills the object.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    public class CLS_PagosERPInfo
    {
        /// <summary>
        /// String constants for column or key names. All but Id equal the name of the property they
        /// pair with, and renaming a property does not update its constant, so both must be changed
        /// together.
        /// </summary>
        public class FieldNames
        {
            /// <summary>
            /// Holds "NUM_DOC" rather than "Id". The NUM_DOC value itself is stored in _NUM_DOC and
            /// exposed through MyProperty, not through the Id property.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string Version = "Version";
            public const string RFCEmisor = "RFCEmisor";
            public const string OrigenComprobante = "OrigenComprobante";
            public const string TipoComprobante = "TipoComprobante";
            public const string NoDocumentoPago = "NoDocumentoPago";
            public const string SeriePago = "SeriePago";
            public const string FolioPago = "FolioPago";
            public const string UUIDPago = "UUIDPago";
            public const string ClaveProveedor = "ClaveProveedor";
            public const string RFCProveedor = "RFCProveedor";
            public const string RazonSocialProveedor = "RazonSocialProveedor";
            public const string FechaPago = "FechaPago";
            public const string FormaPago = "FormaPago";
            public const string Moneda = "Moneda";
            public const string TipoCambio = "TipoCambio";
            public const string MontoPago = "MontoPago";
            public const string FechaRegistro = "FechaRegistro";
            public const string SerieFactura = "SerieFactura";
            public const string FolioFactura = "FolioFactura";
            public const string UUIDFactura = "UUIDFactura";
            public const string FechaFacturacion = "FechaFacturacion";
            public const string MonedaDR = "MonedaDR";
            public const string TipoCambioDR = "TipoCambioDR";
            public const string Parcialidad = "Parcialidad";
            public const string ImporteFactura = "ImporteFactura";
            public const string ImportePagado = "ImportePagado";
            public const string SaldoFactura = "SaldoFactura";
            public const string Departamento = "Departamento";
            public const string ReferenciaERP = "ReferenciaERP";
            public const string HasError = "HasError";
            public const string MetodoPago = "MetodoPago";
            public const string Comentarios = "Comentarios";
        }

        /// <summary>
        /// Backs MyProperty only. It is a separate field from _Id, so assigning one never changes
        /// the other.
        /// </summary>
        private int _NUM_DOC;
        private int _Id;
        private string _Version;
        private string _RFCEmisor;
        private string _OrigenComprobante;
        private string _TipoComprobante;
        private string _NoDocumentoPago;
        private string _SeriePago;
        private string _FolioPago;
        private string _UUIDPago;
        private string _ClaveProveedor;
        private string _RFCProveedor;
        private string _RazonSocialProveedor;
        /// <summary>
        /// Nullable, so a payment with no date keeps null instead of DateTime.MinValue. Readers
        /// must check HasValue before using Value, which throws InvalidOperationException when
        /// empty.
        /// </summary>
        private DateTime? _FechaPago;
        private string _FormaPago;
        private string _Moneda;
        /// <summary>
        /// Amounts and exchange rates are Double and default to 0.0, so an unset rate reads as 0
        /// and cannot be told apart from an explicit zero.
        /// </summary>
        private Double _TipoCambio;
        private Double _MontoPago;
        private DateTime? _FechaRegistro;
        private string _SerieFactura;
        private string _FolioFactura;
        private string _UUIDFactura;
        private DateTime? _FechaFacturacion;
        private string _MonedaDR;
        private Double _TipoCambioDR;
        private string _Parcialidad;
        private Double _ImporteFactura;
        private Double _ImportePagado;
        private Double _SaldoFactura;
        private string _Departamento;
        private string _ReferenciaERP;
        /// <summary>
        /// Defaults to false, so a fresh record reads as error-free until something sets it.
        /// </summary>
        private bool _HasError;
        private string _MetodoPago;
        private string _Comentarios;

        /// <summary>
        /// Creates an empty record: strings null, numbers 0, dates null, HasError false.
        /// </summary>
        public CLS_PagosERPInfo() { }

        /// <summary>
        /// Reads and writes _NUM_DOC, the value that FieldNames.Id names; it does not touch _Id.
        /// </summary>
        public int MyProperty
        {
            get { return _NUM_DOC; }
            set { _NUM_DOC = value; }
        }

        /// <summary>
        /// Independent of MyProperty. For example, setting Id = 5 on a new object leaves MyProperty
        /// at 0.
        /// </summary>
        public int Id
        {
            get { return _Id; }
            set { _Id = value; }
        }

        public string Version
        {
            get { return _Version; }
            set { _Version = value; }
        }

        public string RFCEmisor
        {
            get { return _RFCEmisor; }
            set { _RFCEmisor = value; }
        }

        public string OrigenComprobante
        {
            get { return _OrigenComprobante; }
            set { _OrigenComprobante = value; }
        }

        public string TipoComprobante
        {
            get { return _TipoComprobante; }
            set { _TipoComprobante = value; }
        }

        public string NoDocumentoPago
        {
            get { return _NoDocumentoPago; }
            set { _NoDocumentoPago = value; }
        }

        public string SeriePago
        {
            get { return _SeriePago; }
            set { _SeriePago = value; }
        }

        public string FolioPago
        {
            get { return _FolioPago; }
            set { _FolioPago = value; }
        }

        public string UUIDPago
        {
            get { return _UUIDPago; }
            set { _UUIDPago = value; }
        }

        public string ClaveProveedor
        {
            get { return _ClaveProveedor; }
            set { _ClaveProveedor = value; }
        }

        public string RFCProveedor
        {
            get { return _RFCProveedor; }
            set { _RFCProveedor = value; }
        }

        public string RazonSocialProveedor
        {
            get { return _RazonSocialProveedor; }
            set { _RazonSocialProveedor = value; }
        }

        public DateTime? FechaPago
        {
            get { return _FechaPago; }
            set { _FechaPago = value; }
        }

        public string FormaPago
        {
            get { return _FormaPago; }
            set { _FormaPago = value; }
        }

        public string Moneda
        {
            get { return _Moneda; }
            set { _Moneda = value; }
        }

        public Double TipoCambio
        {
            get { return _TipoCambio; }
            set { _TipoCambio = value; }
        }

        public Double MontoPago
        {
            get { return _MontoPago; }
            set { _MontoPago = value; }
        }

        public DateTime? FechaRegistro
        {
            get { return _FechaRegistro; }
            set { _FechaRegistro = value; }
        }

        public string SerieFactura
        {
            get { return _SerieFactura; }
            set { _SerieFactura = value; }
        }

        public string FolioFactura
        {
            get { return _FolioFactura; }
            set { _FolioFactura = value; }
        }

        public string UUIDFactura
        {
            get { return _UUIDFactura; }
            set { _UUIDFactura = value; }
        }

        public DateTime? FechaFacturacion
        {
            get { return _FechaFacturacion; }
            set { _FechaFacturacion = value; }
        }

        public string MonedaDR
        {
            get { return _MonedaDR; }
            set { _MonedaDR = value; }
        }

        /// <summary>
        /// Separate from TipoCambio. Each rate is its own field, and neither is derived from the
        /// other or from Moneda and MonedaDR.
        /// </summary>
        public Double TipoCambioDR
        {
            get { return _TipoCambioDR; }
            set { _TipoCambioDR = value; }
        }

        /// <summary>
        /// Kept as text, not a number, so any string is accepted and no ordering or range is
        /// enforced.
        /// </summary>
        public string Parcialidad
        {
            get { return _Parcialidad; }
            set { _Parcialidad = value; }
        }

        /// <summary>
        /// ImporteFactura, ImportePagado and SaldoFactura are stored independently. Setting
        /// ImporteFactura = 100 and ImportePagado = 40 leaves SaldoFactura at 0, not 60, unless it
        /// is assigned too.
        /// </summary>
        public Double ImporteFactura
        {
            get { return _ImporteFactura; }
            set { _ImporteFactura = value; }
        }

        public Double ImportePagado
        {
            get { return _ImportePagado; }
            set { _ImportePagado = value; }
        }

        public Double SaldoFactura
        {
            get { return _SaldoFactura; }
            set { _SaldoFactura = value; }
        }

        public string Departamento
        {
            get { return _Departamento; }
            set { _Departamento = value; }
        }

        public string ReferenciaERP
        {
            get { return _ReferenciaERP; }
            set { _ReferenciaERP = value; }
        }

        public bool HasError
        {
            get { return _HasError; }
            set { _HasError = value; }
        }

        public string MetodoPago
        {
            get { return _MetodoPago; }
            set { _MetodoPago = value; }
        }

        /// <summary>
        /// Free text with no length limit in this class; null until assigned.
        /// </summary>
        public string Comentarios
        {
            get { return _Comentarios; }
            set { _Comentarios = value; }
        }
    }
}

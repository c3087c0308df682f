/*
 * Holds one row of an external payments table as plain strings: the nested FieldName class gives
 * the column names, and a matching private field and property carry each value. Every column,
 * including dates, amounts, exchange rates and the row id, is kept as string, so no parsing,
 * rounding or validation happens here; callers convert when they read or write the table. Each
 * constant's value equals its own name, so the same string can name both the column and the
 * property.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// There is no explicit constructor, so every property of a new instance starts as null until
    /// it is set; code that writes a row must expect null for any column it never filled.
    /// </summary>
    public class CLS_ExtrenalTablePagosDB_Info
    {
        #region Nombres de campos
        /// <summary>
        /// Representa los nombres de campos de la propiedad o fila de la tabla.
        /// </summary>
        public class FieldName
        {

            /// <summary>
            /// Values keep the exact casing and spelling shown, such as lower-case id and
            /// tipoComprobante and RazonSocialProveesdor; any code that finds columns or properties
            /// by these strings depends on them staying identical to the property names below.
            /// </summary>
            public const string id = "id";
            public const string Version = "Version";
            public const string RFCEmisor = "RFCEmisor";
            public const string Origencomprobante = "Origencomprobante";
            public const string tipoComprobante = "tipoComprobante";
            public const string IdDocumentoPago = "IdDocumentoPago";
            public const string SeriePago = "SeriePago";
            public const string FolioPago = "FolioPago";
            public const string UUIDPago = "UUIDPago";
            public const string ClaveProveedor = "ClaveProveedor";
            public const string RFCProveedor = "RFCProveedor";
            public const string RazonSocialProveesdor = "RazonSocialProveesdor";
            public const string FechaPago = "FechaPago";
            public const string Moneda = "Moneda";
            /// <summary>
            /// Amounts and rates such as TipoCambio and MontoPago are text, so a value like 17.25
            /// keeps whatever decimal separator it arrived with; convert with a known culture
            /// before doing arithmetic on it.
            /// </summary>
            public const string TipoCambio = "TipoCambio";
            public const string MontoPago = "MontoPago";
            public const string FechaRegistro = "FechaRegistro";
            public const string SerieFactura = "SerieFactura";
            public const string FolioFactura = "FolioFactura";
            public const string UUIDFacturacion = "UUIDFacturacion";
            public const string FechaFacturacion = "FechaFacturacion";
            /// <summary>
            /// MonedaDR and TipoCambioDR are separate columns from Moneda and TipoCambio, so a row
            /// carries two currency and rate pairs side by side, and nothing in this class ties one
            /// pair to the other.
            /// </summary>
            public const string MonedaDR = "MonedaDR";
            public const string TipoCambioDR = "TipoCambioDR";
            public const string Parcialidad = "Parcialidad";
            public const string ImporteFactura = "ImporteFactura";
            public const string ImportePagado = "ImportePagado";
            public const string SaldoFactura = "SaldoFactura";
            public const string Departamento = "Departamento";
            public const string ReferenciaERP = "ReferenciaERP";
            public const string MetodoPago = "MetodoPago";
            public const string Observaciones = "Observaciones";
            /// <summary>
            /// Procesado is a string rather than a bool, so which values mark a row as processed is
            /// decided entirely by the code that reads and writes it.
            /// </summary>
            public const string Procesado = "Procesado"; 
        }
        #endregion

        /// <summary>
        /// One backing field per FieldName constant, each declared as string and defaulting to
        /// null.
        /// </summary>
        private string mid;
        private string mVersion;
        private string mRFCEmisor;
        private string mOrigencomprobante;
        private string mtipoComprobante;
        private string mIdDocumentoPago;
        private string mSeriePago;
        private string mFolioPago;
        private string mUUIDPago;
        private string mClaveProveedor;
        private string mRFCProveedor;
        private string mRazonSocialProveesdor;
        private string mFechaPago;
        private string mMoneda;
        private string mTipoCambio;
        private string mMontoPago;
        private string mFechaRegistro;
        private string mSerieFactura;
        private string mFolioFactura;
        private string mUUIDFacturacion;
        private string mFechaFacturacion;
        private string mMonedaDR;
        private string mTipoCambioDR;
        private string mParcialidad;
        private string mImporteFactura;
        private string mImportePagado;
        private string mSaldoFactura;
        private string mDepartamento;
        private string mReferenciaERP;
        private string mMetodoPago;
        private string mObservaciones;
        private string mProcesado;

        /// <summary>
        /// Every property is a plain get/set pass-through with no checks, so an empty string, null
        /// or text of any length is stored and returned unchanged.
        /// </summary>
        public string id { get => mid; set => mid = value; }
        public string Version { get => mVersion; set => mVersion = value; }
        public string RFCEmisor { get => mRFCEmisor; set => mRFCEmisor = value; }
        public string Origencomprobante { get => mOrigencomprobante; set => mOrigencomprobante = value; }
        public string tipoComprobante { get => mtipoComprobante; set => mtipoComprobante = value; }
        public string IdDocumentoPago { get => mIdDocumentoPago; set => mIdDocumentoPago = value; }
        public string SeriePago { get => mSeriePago; set => mSeriePago = value; }
        public string FolioPago { get => mFolioPago; set => mFolioPago = value; }
        public string UUIDPago { get => mUUIDPago; set => mUUIDPago = value; }
        public string ClaveProveedor { get => mClaveProveedor; set => mClaveProveedor = value; }
        public string RFCProveedor { get => mRFCProveedor; set => mRFCProveedor = value; }
        public string RazonSocialProveesdor { get => mRazonSocialProveesdor; set => mRazonSocialProveesdor = value; }
        public string FechaPago { get => mFechaPago; set => mFechaPago = value; }
        public string Moneda { get => mMoneda; set => mMoneda = value; }
        public string TipoCambio { get => mTipoCambio; set => mTipoCambio = value; }
        public string MontoPago { get => mMontoPago; set => mMontoPago = value; }
        public string FechaRegistro { get => mFechaRegistro; set => mFechaRegistro = value; }
        public string SerieFactura { get => mSerieFactura; set => mSerieFactura = value; }
        public string FolioFactura { get => mFolioFactura; set => mFolioFactura = value; }
        public string UUIDFacturacion { get => mUUIDFacturacion; set => mUUIDFacturacion = value; }
        public string FechaFacturacion { get => mFechaFacturacion; set => mFechaFacturacion = value; }
        public string MonedaDR { get => mMonedaDR; set => mMonedaDR = value; }
        public string TipoCambioDR { get => mTipoCambioDR; set => mTipoCambioDR = value; }
        public string Parcialidad { get => mParcialidad; set => mParcialidad = value; }
        public string ImporteFactura { get => mImporteFactura; set => mImporteFactura = value; }
        public string ImportePagado { get => mImportePagado; set => mImportePagado = value; }
        public string SaldoFactura { get => mSaldoFactura; set => mSaldoFactura = value; }
        public string Departamento { get => mDepartamento; set => mDepartamento = value; }
        public string ReferenciaERP { get => mReferenciaERP; set => mReferenciaERP = value; }
        public string MetodoPago { get => mMetodoPago; set => mMetodoPago = value; }
        public string Observaciones { get => mObservaciones; set => mObservaciones = value; }
        public string Procesado { get => mProcesado; set => mProcesado = value; }
    }
}

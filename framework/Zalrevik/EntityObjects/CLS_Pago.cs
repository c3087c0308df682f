using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Pago del complemento de pagos.
    /// </summary>
    public class CLS_Pago
    {
        #region Propiedades
        public string FechaPago { get; set; }
        public string FormaDePagoP { get; set; }
        public string MonedaP { get; set; }
        public string TipoCambioP { get; set; }
        public string Monto { get; set; }
        public string NumOperacion { get; set; }
        public string RfcEmisorCtaOrd { get; set; }
        public string NomBancoOrdExt { get; set; }
        public string CtaOrdenante { get; set; }
        public string RfcEmisorCtaBen { get; set; }
        public string CtaBeneficiario { get; set; }
        public string TipoCadPago { get; set; }
        public string CertPago { get; set; }
        public string CadPago { get; set; }
        public string SelloPago { get; set; }
        public string RFC { get; set; }
        public List<CLS_DoctoRelacionado> Documentos { get; set; } = new List<CLS_DoctoRelacionado>();
        public List<CLS_Impuestos> Impuestos { get; set; } = new List<CLS_Impuestos>();
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string CadPago { get { return "CadPago"; } }
            public virtual string CertPago { get { return "CertPago"; } }
            public virtual string ComprobanteBookId { get { return "ComprobanteBookId"; } }
            public virtual string ComprobanteId { get { return "ComprobanteId"; } }
            public virtual string CtaBeneficiario { get { return "CtaBeneficiario"; } }
            public virtual string CtaOrdenante { get { return "CtaOrdenante"; } }
            public virtual string FechaPago { get { return "FechaPago"; } }
            public virtual string FormaDePagoP { get { return "FormaDePagoP"; } }
            public virtual string ID { get { return "ID"; } }
            public virtual string IsGenerated { get { return "IsGenerated"; } }
            public virtual string MonedaP { get { return "MonedaP"; } }
            public virtual string Monto { get { return "Monto"; } }
            public virtual string NomBancoOrdExt { get { return "NomBancoOrdExt"; } }
            public virtual string NumOperacion { get { return "NumOperacion"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string RFC { get { return "RFC"; } }
            public virtual string RfcEmisorCtaBen { get { return "RfcEmisorCtaBen"; } }
            public virtual string RfcEmisorCtaOrd { get { return "RfcEmisorCtaOrd"; } }
            public virtual string SelloPago { get { return "SelloPago"; } }
            public virtual string TipoCadPago { get { return "TipoCadPago"; } }
            public virtual string TipoCambioP { get { return "TipoCambioP"; } }
        }

        #endregion
    }
}

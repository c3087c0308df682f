namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos
{
    /// <summary>
    /// Nodos y atributos del complemento de recepción de pagos (pago10 y pago20) que CLS_ComplementosPagosSATDAL lee del CFDI,
    /// y las claves y nombres de los impuestos.
    /// </summary>
    public static class TimbradoXML
    {
        #region Nodos

        public const string Pagos = "Pagos";
        public const string PagosOne = "pago10:Pagos";
        public const string PagosTwo = "pago20:Pagos";
        public const string PrefijoPago10 = "pago10:";
        public const string PrefijoPago20 = "pago20:";
        public const string DoctoRelacionado = "DoctoRelacionado";
        public const string TotalImpuestos = "Impuestos";
        public const string Retencion = "Retencion";
        public const string Traslado = "Traslado";

        #endregion

        #region Atributos del pago

        public const string FechaPago = "FechaPago";
        public const string FormDePagop = "FormaDePagoP";
        public const string MonedaP = "MonedaP";
        public const string TipoCambioP = "TipoCambioP";
        public const string Monto = "Monto";
        public const string NumOperacion = "NumOperacion";
        public const string RfcEmisorCtaOrd = "RfcEmisorCtaOrd";
        public const string NomBancoOrdExt = "NomBancoOrdExt";
        public const string CtaOrdenante = "CtaOrdenante";
        public const string RfcEmisorCtaBen = "RfcEmisorCtaBen";
        public const string CtaBeneficiario = "CtaBeneficiario";
        public const string TipoCadenaP = "TipoCadPago";
        public const string CertificadoP = "CertPago";
        public const string CadenaPago = "CadPago";
        public const string SelloPago = "SelloPago";

        #endregion

        #region Atributos del documento relacionado

        public const string IdDocumento = "IdDocumento";
        public const string Serie = "Serie";
        public const string Folio = "Folio";
        public const string MonedaDR = "MonedaDR";
        public const string TipoCambioDR = "TipoCambioDR";
        public const string MetodoDePago = "MetodoDePagoDR";
        public const string NumParcialidad = "NumParcialidad";
        public const string ImpSaldoAnt = "ImpSaldoAnt";
        public const string ImpPagado = "ImpPagado";
        public const string ImpSaldoInsoluto = "ImpSaldoInsoluto";

        #endregion

        #region Atributos de los impuestos

        public const string TotalImpuestosRetenidos = "TotalImpuestosRetenidos";
        public const string TotalImpuestosTrasladados = "TotalImpuestosTrasladados";
        public const string Impuesto = "Impuesto";
        public const string TipoFactor = "TipoFactor";
        public const string TasaOCuota = "TasaOCuota";
        public const string Importe = "Importe";

        /// <summary>Claves del catálogo de impuestos del SAT.</summary>
        public const string ISR = "001";
        public const string IVA = "002";
        public const string IEPS = "003";

        /// <summary>Nombres con que se guardan.</summary>
        public const string ImpuestoISR = "ISR";
        public const string ImpuestoIVA = "IVA";
        public const string ImpuestoIEPS = "IEPS";

        #endregion
    }
}

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Complementos.Pagos
{
    /// <summary>
    /// Nodos y atributos del complemento de recepción de pagos (pago10 y pago20) que CLS_ComplementosPagosSATDAL lee del CFDI,
    /// y las claves y nombres de los impuestos. Los atributos van en minúsculas: se comparan con el nombre en minúsculas.
    /// </summary>
    public static class TimbradoXML
    {
        #region Nodos

        public const string Pagos = "Pago";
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

        public const string FechaPago = "fechapago";
        public const string FormDePagop = "formadepagop";
        public const string MonedaP = "monedap";
        public const string TipoCambioP = "tipocambiop";
        public const string Monto = "monto";
        public const string NumOperacion = "numoperacion";
        public const string RfcEmisorCtaOrd = "rfcemisorctaord";
        public const string NomBancoOrdExt = "nombancoordext";
        public const string CtaOrdenante = "ctaordenante";
        public const string RfcEmisorCtaBen = "rfcemisorctaben";
        public const string CtaBeneficiario = "ctabeneficiario";
        public const string TipoCadenaP = "tipocadpago";
        public const string CertificadoP = "certpago";
        public const string CadenaPago = "cadpago";
        public const string SelloPago = "sellopago";

        #endregion

        #region Atributos del documento relacionado

        public const string IdDocumento = "iddocumento";
        public const string Serie = "serie";
        public const string Folio = "folio";
        public const string MonedaDR = "monedadr";
        public const string TipoCambioDR = "tipocambiodr";
        public const string MetodoDePago = "metododepagodr";
        public const string NumParcialidad = "numparcialidad";
        public const string ImpSaldoAnt = "impsaldoant";
        public const string ImpPagado = "imppagado";
        public const string ImpSaldoInsoluto = "impsaldoinsoluto";

        #endregion

        #region Atributos de los impuestos

        public const string TotalImpuestosRetenidos = "totalimpuestosretenidos";
        public const string TotalImpuestosTrasladados = "totalimpuestostrasladados";
        public const string Impuesto = "impuesto";
        public const string TipoFactor = "tipofactor";
        public const string TasaOCuota = "tasaocuota";
        public const string Importe = "importe";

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

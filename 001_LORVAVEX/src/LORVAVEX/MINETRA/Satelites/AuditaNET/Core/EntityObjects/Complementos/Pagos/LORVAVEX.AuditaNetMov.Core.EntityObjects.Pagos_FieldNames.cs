/*
 * Supplies SAT-suffixed names for the CLS_Pago fields by overriding the base FieldNames
 * properties. They run from FechaPago and Monto, through the CtaOrdenante and CtaBeneficiario
 * groups, to CadPago, CertPago and SelloPago. Because the getters return literals and keep no
 * state, any instance gives the same answers, so callers can create one wherever the base
 * FieldNames type is expected. Fields repeats the values as constants, with one extra entry.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	using System;
	
	public class CLS_PagoSATFieldsName : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Pago.FieldNames
	{

        public CLS_PagoSATFieldsName() : 
                base()
        {
        }

        /// <summary>
        /// ID stays NUM_DOC without the suffix. Each of the other twenty overrides appends SAT to
        /// its own property name, for example RfcEmisorCtaOrd becomes RfcEmisorCtaOrdSAT.
        /// </summary>
        public override string ID { get { return "NUM_DOC"; } }
        public override string FechaPago { get { return "FechaPagoSAT"; } }
        public override string FormaDePagoP { get { return "FormaDePagoPSAT"; } }
        public override string MonedaP { get { return "MonedaPSAT"; } }
        public override string TipoCambioP { get { return "TipoCambioPSAT"; } }
        public override string Monto { get { return "MontoSAT"; } }
        public override string NumOperacion { get { return "NumOperacionSAT"; } }
        public override string RfcEmisorCtaOrd { get { return "RfcEmisorCtaOrdSAT"; } }
        public override string NomBancoOrdExt { get { return "NomBancoOrdExtSAT"; } }
        public override string CtaOrdenante { get { return "CtaOrdenanteSAT"; } }
        public override string RfcEmisorCtaBen { get { return "RfcEmisorCtaBenSAT"; } }
        public override string CtaBeneficiario { get { return "CtaBeneficiarioSAT"; } }
        public override string TipoCadPago { get { return "TipoCadPagoSAT"; } }
        public override string CertPago { get { return "CertPagoSAT"; } }
        public override string CadPago { get { return "CadPagoSAT"; } }
        public override string SelloPago { get { return "SelloPagoSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
        /// <summary>
        /// RFC, IsGenerated, ComprobanteId and ComprobanteBookId follow the same rule, so RFC maps
        /// to RFCSAT with the suffix placed directly after the capital letters.
        /// </summary>
        public override string RFC { get { return "RFCSAT"; } }
        public override string IsGenerated { get { return "IsGeneratedSAT"; } }
        public override string ComprobanteId { get { return "ComprobanteIdSAT"; } }
        public override string ComprobanteBookId { get { return "ComprobanteBookIdSAT"; } }


        /// <summary>
        /// Fields begins with Version, which has no override above and keeps its plain name. The
        /// remaining twenty-one constants match the overrides one for one.
        /// </summary>
        public class Fields
		{
            // Propiedades
            public const string Version = "Version";
            public const string ID = "NUM_DOC";
            public const string FechaPago = "FechaPagoSAT";
            public const string FormaDePagoP = "FormaDePagoPSAT";
            public const string MonedaP = "MonedaPSAT";
            public const string TipoCambioP = "TipoCambioPSAT";
            public const string Monto = "MontoSAT";
            public const string NumOperacion = "NumOperacionSAT";
            public const string RfcEmisorCtaOrd = "RfcEmisorCtaOrdSAT";
            public const string NomBancoOrdExt = "NomBancoOrdExtSAT";
            public const string CtaOrdenante = "CtaOrdenanteSAT";
            public const string RfcEmisorCtaBen = "RfcEmisorCtaBenSAT";
            public const string CtaBeneficiario = "CtaBeneficiarioSAT";
            public const string TipoCadPago = "TipoCadPagoSAT";
            public const string CertPago = "CertPagoSAT";
            public const string CadPago = "CadPagoSAT";
            public const string SelloPago = "SelloPagoSAT";
            public const string OperacionId = "OperacionIdSAT";
            public const string RFC = "RFCSAT";
            public const string IsGenerated = "IsGeneratedSAT";
            public const string ComprobanteId = "ComprobanteIdSAT";
            public const string ComprobanteBookId = "ComprobanteBookIdSAT";

        }
    }
}
#pragma warning restore 1591

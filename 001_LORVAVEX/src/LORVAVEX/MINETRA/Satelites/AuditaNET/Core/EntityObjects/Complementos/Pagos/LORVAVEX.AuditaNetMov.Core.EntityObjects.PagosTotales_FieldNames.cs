/*
 * Supplies SAT-suffixed names for the CLS_PagosTotales fields by overriding the base FieldNames
 * properties, and repeats them as constants in Fields. The names cover the TotalRetenciones group,
 * the TotalTrasladosBase and TotalTrasladosImpuesto groups, MontoTotalPagos and OperacionId.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	public class CLS_PagosTotalesSATFieldsName : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_PagosTotales.FieldNames
	{

        public CLS_PagosTotalesSATFieldsName() : 
                base()
        {
        }

        /// <summary>
        /// Only ID stays unsuffixed as NUM_DOC. Every other name here is its property name with SAT
        /// appended.
        /// </summary>
        public override string ID { get { return "NUM_DOC"; } }
        public override string TotalRetencionesIVA { get { return "TotalRetencionesIVASAT"; } }
        public override string TotalRetencionesISR { get { return "TotalRetencionesISRSAT"; } }
        public override string TotalRetencionesIEPS { get { return "TotalRetencionesIEPSSAT"; } }
        /// <summary>
        /// Base and Impuesto names come in pairs for each suffix 16, 8 and 0, for example
        /// TotalTrasladosBaseIVA16SAT with TotalTrasladosImpuestoIVA16SAT. Exento has only a Base
        /// name and no matching Impuesto entry.
        /// </summary>
        public override string TotalTrasladosBaseIVA16 { get { return "TotalTrasladosBaseIVA16SAT"; } }
        public override string TotalTrasladosImpuestoIVA16 { get { return "TotalTrasladosImpuestoIVA16SAT"; } }
        public override string TotalTrasladosBaseIVA8 { get { return "TotalTrasladosBaseIVA8SAT"; } }
        public override string TotalTrasladosImpuestoIVA8 { get { return "TotalTrasladosImpuestoIVA8SAT"; } }
        public override string TotalTrasladosBaseIVA0 { get { return "TotalTrasladosBaseIVA0SAT"; } }
        public override string TotalTrasladosImpuestoIVA0 { get { return "TotalTrasladosImpuestoIVA0SAT"; } }
        public override string TotalTrasladosBaseIVAExento { get { return "TotalTrasladosBaseIVAExentoSAT"; } }
        public override string MontoTotalPagos { get { return "MontoTotalPagosSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }

        /// <summary>
        /// Holds the same thirteen strings as the overrides above, kept equal by hand. A name added
        /// to the base FieldNames needs both an override and a constant here to get its SAT form.
        /// </summary>
        public class Fields
		{
            // Propiedades
            public const string ID = "NUM_DOC";
            public const string TotalRetencionesIVA = "TotalRetencionesIVASAT";
            public const string TotalRetencionesISR = "TotalRetencionesISRSAT";
            public const string TotalRetencionesIEPS = "TotalRetencionesIEPSSAT";
            public const string TotalTrasladosBaseIVA16 = "TotalTrasladosBaseIVA16SAT";
            public const string TotalTrasladosImpuestoIVA16 = "TotalTrasladosImpuestoIVA16SAT";
            public const string TotalTrasladosBaseIVA8 = "TotalTrasladosBaseIVA8SAT";
            public const string TotalTrasladosImpuestoIVA8 = "TotalTrasladosImpuestoIVA8SAT";
            public const string TotalTrasladosBaseIVA0 = "TotalTrasladosBaseIVA0SAT";
            public const string TotalTrasladosImpuestoIVA0 = "TotalTrasladosImpuestoIVA0SAT";
            public const string TotalTrasladosBaseIVAExento = "TotalTrasladosBaseIVAExentoSAT";
            public const string MontoTotalPagos = "MontoTotalPagosSAT";
            public const string OperacionId = "OperacionIdSAT";

        }
    }
}

#pragma warning restore 1591

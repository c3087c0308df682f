/*
 * Overrides the CLS_Retencion FieldNames members with the names used for SAT data and repeats them
 * as constants in Fields.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	public class CLS_RetencionSATFieldsName : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Retencion.FieldNames
	{

        public CLS_RetencionSATFieldsName() : 
                base()
        {
        }

        /// <summary>
        /// ID, Impuesto, Importe and OperacionId follow the usual pattern: NUM_DOC plus three
        /// SAT-suffixed names.
        /// </summary>
        public override string ID { get { return "NUM_DOC"; } }
        public override string Impuesto { get { return "ImpuestoSAT"; } }
        public override string Importe { get { return "ImporteSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
        /// <summary>
        /// TipoFactor, TasaOCuota and Retencion return their own property names with no SAT suffix.
        /// A lookup keyed on TipoFactor therefore gets TipoFactor, not the TipoFactorSAT that
        /// CLS_TrasladoSATFieldsName returns.
        /// </summary>
        public override string TipoFactor { get { return "TipoFactor"; } }
        public override string TasaOCuota { get { return "TasaOCuota"; } }
        public override string Retencion { get { return "Retencion"; } }

        public class Fields
		{
            // Propiedades
            public const string ID = "NUM_DOC";
            public const string Impuesto = "ImpuestoSAT";
            public const string Importe = "ImporteSAT";
            public const string OperacionId = "OperacionIdSAT";
            public const string TipoFactor = "TipoFactor";
            public const string TasaOCuota = "TasaOCuota";
            public const string Retencion = "Retencion";
        }
    }
}

#pragma warning restore 1591

/*
 * Overrides the CLS_Traslado FieldNames members with the names used for SAT data and repeats them
 * as constants in Fields.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	public class CLS_TrasladoSATFieldsName : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Traslado.FieldNames
	{

        public CLS_TrasladoSATFieldsName() : 
                base()
        {
        }

        /// <summary>
        /// Apart from ID as NUM_DOC and Traslado below, each name is its property name plus SAT.
        /// This includes TipoFactor and TasaOCuota, which the Retencion map leaves unsuffixed.
        /// </summary>
        public override string ID { get { return "NUM_DOC"; } }
        public override string Impuesto { get { return "ImpuestoSAT"; } }
        public override string TipoFactor { get { return "TipoFactorSAT"; } }
        public override string TasaOCuota { get { return "TasaOCuotaSAT"; } }
        public override string Importe { get { return "ImporteSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
        /// <summary>
        /// Traslado returns its bare property name, Traslado, with no SAT suffix.
        /// </summary>
        public override string Traslado { get { return "Traslado"; } }

        public class Fields
		{
            // Propiedades
            public const string ID = "NUM_DOC";
            public const string Impuesto = "ImpuestoSAT";
            public const string TipoFactor = "TipoFactorSAT";
            public const string TasaOCuota = "TasaOCuotaSAT";
            public const string Importe = "ImporteSAT";
            public const string OperacionId = "OperacionIdSAT";
            public const string Traslado = "Traslado";
        }
    }
}

#pragma warning restore 1591

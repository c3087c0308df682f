/*
 * Overrides the four CLS_Impuestos FieldNames members shown with SAT names and repeats them as
 * constants in Fields.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	public class CLS_ImpuestosSATFieldsName : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Impuestos.FieldNames
	{

        public CLS_ImpuestosSATFieldsName() : 
                base()
        {
        }

        /// <summary>
        /// ID keeps the unsuffixed NUM_DOC, while the two totals and OperacionId gain SAT, for
        /// example TotalImpuestosRetenidos becomes TotalImpuestosRetenidosSAT.
        /// </summary>
        public override string ID { get { return "NUM_DOC";  } }
        public override string TotalImpuestosRetenidos { get { return "TotalImpuestosRetenidosSAT"; } }
        public override string TotalImpuestosTrasladados { get { return "TotalImpuestosTrasladadosSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
        
        /// <summary>
        /// Mirrors the overrides for compile-time use, so update both together.
        /// </summary>
        public class Fields
		{
            // Propiedades
            public const string ID = "NUM_DOC";
            public const string TotalImpuestosRetenidos = "TotalImpuestosRetenidosSAT";
            public const string TotalImpuestosTrasladados = "TotalImpuestosTrasladadosSAT";
            public const string OperacionId = "OperacionIdSAT";
        }
    }
}
#pragma warning restore 1591

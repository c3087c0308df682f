/*
 * Overrides the two CLS_Propietario FieldNames members with SAT-suffixed names and repeats them as
 * constants in Fields.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
	public class CLS_PropietarioSATFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos.CLS_Propietario.FieldNames
	{

        public CLS_PropietarioSATFieldNames() : base() { }

        public override string PropietarioNumRegIdTrib { get { return "PropietarioNumRegIdTribSAT"; } }
        /// <summary>
        /// The property is named ResidenciaFiscal, but its value gains a Propietario prefix, giving
        /// PropietarioResidenciaFiscalSAT. The override above already starts with Propietario.
        /// </summary>
        public override string ResidenciaFiscal { get { return "PropietarioResidenciaFiscalSAT"; } }

        public class Fields
		{
            // Propiedades
            public const string PropietarioNumRegIdTrib = "PropietarioNumRegIdTribSAT";
            public const string ResidenciaFiscal = "PropietarioResidenciaFiscalSAT";

        }
	}
}

#pragma warning restore 1591

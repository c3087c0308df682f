/*
 * Overrides the Curp and NumRegIdTrib names of the base CLS_Receptor FieldNames with
 * Receptor-prefixed SAT names. Any other base name stays as the base returns it, and Fields
 * repeats both values as constants.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
	public class CLS_ReceptorSATFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos.CLS_Receptor.FieldNames
	{

        public CLS_ReceptorSATFieldNames() : base() { }

        public override string Curp { get { return "ReceptorCurpSAT"; } }
        public override string NumRegIdTrib { get { return "ReceptorNumRegIdTribSAT"; } }

        public class Fields
		{
            // Propiedades
            public const string Curp = "ReceptorCurpSAT";
            public const string NumRegIdTrib = "ReceptorNumRegIdTribSAT";
        }
    }
}

#pragma warning restore 1591

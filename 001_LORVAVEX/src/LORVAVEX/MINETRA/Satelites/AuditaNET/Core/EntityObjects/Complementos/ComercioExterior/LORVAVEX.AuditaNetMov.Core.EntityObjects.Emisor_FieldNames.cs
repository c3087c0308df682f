/*
 * Overrides only the Curp name of the base CLS_Emisor FieldNames, returning EmisorCurpSAT. Every
 * other name comes from the base unchanged, and Fields repeats the value as a constant.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
	public class CLS_EmisorSATFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos.CLS_Emisor.FieldNames
	{

        public CLS_EmisorSATFieldNames() : base() { }

        public override string Curp { get { return "EmisorCurpSAT"; } }

        public class Fields
		{
            // Propiedades
            public const string Curp = "EmisorCurpSAT";
        }
	}
}


#pragma warning restore 1591

/*
 * Supplies SAT-suffixed names for each CLS_DomicilioEmisor field by overriding the base FieldNames
 * properties, for example Calle becomes EmisorCalleSAT. Any code that asks an instance of this
 * type for a name therefore gets the SAT variant. The nested Fields class repeats every string as
 * a constant for places that need a compile-time value.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
	public class CLS_DomicilioEmisorSATFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos.CLS_DomicilioEmisor.FieldNames
	{

        public CLS_DomicilioEmisorSATFieldNames() : base() { }


        /// <summary>
        /// Each getter returns a literal, so the value never depends on construction or state.
        /// </summary>
        public override string Calle { get { return "EmisorCalleSAT"; } }
        public override string NumeroExterior { get { return "EmisorNumeroExteriorSAT"; } }
        public override string NumeroInterior { get { return "EmisorNumeroInteriorSAT"; } }
        public override string Colonia { get { return "EmisorColoniaSAT"; } }
        public override string Localidad { get { return "EmisorLocalidadSAT"; } }
        public override string Referencia { get { return "EmisorReferenciaSAT"; } }
        public override string Municipio { get { return "EmisorMunicipioSAT"; } }
        public override string Estado { get { return "EmisorEstadoSAT"; } }
        public override string Pais { get { return "EmisorPaisSAT"; } }
        public override string CodigoPostal { get { return "EmisorCodigoPostalSAT"; } }

	    /// <summary>
	    /// Holds the same ten strings as the overrides above. Nothing links the two lists, so
	    /// renaming a column means editing both.
	    /// </summary>
	    public class Fields
		{
            // Propiedades
            public const string Calle = "EmisorCalleSAT";
            public const string NumeroExterior = "EmisorNumeroExteriorSAT";
            public const string NumeroInterior = "EmisorNumeroInteriorSAT";
            public const string Colonia = "EmisorColoniaSAT";
            public const string Localidad = "EmisorLocalidadSAT";
            public const string Referencia = "EmisorReferenciaSAT";
            public const string Municipio = "EmisorMunicipioSAT";
            public const string Estado = "EmisorEstadoSAT";
            public const string Pais = "EmisorPaisSAT";
            public const string CodigoPostal = "EmisorCodigoPostalSAT";
        }
	}
}

#pragma warning restore 1591

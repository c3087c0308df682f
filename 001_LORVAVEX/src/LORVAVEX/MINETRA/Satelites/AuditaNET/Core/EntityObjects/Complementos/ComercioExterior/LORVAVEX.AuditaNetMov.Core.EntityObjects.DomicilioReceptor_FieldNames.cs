/*
 * Supplies SAT-suffixed names for each CLS_DomicilioReceptor field, following the DomicilioEmisor
 * names but with a Receptor prefix, so Calle maps to ReceptorCalleSAT and Pais maps to
 * ReceptorPaisSAT. Code that holds a base FieldNames reference and receives this instance reads
 * these names. The nested Fields class repeats them as constants for compile-time use.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
	public class CLS_DomicilioReceptorSATFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos.CLS_DomicilioReceptor.FieldNames
	{

        public CLS_DomicilioReceptorSATFieldNames() : base() { }

        /// <summary>
        /// The getters return fixed literals and keep no state, so any instance returns the same
        /// names to every caller.
        /// </summary>
        public override string Calle { get { return "ReceptorCalleSAT"; } }
        public override string NumeroExterior { get { return "ReceptorNumeroExteriorSAT"; } }
        public override string NumeroInterior { get { return "ReceptorNumeroInteriorSAT"; } }
        public override string Colonia { get { return "ReceptorColoniaSAT"; } }
        public override string Localidad { get { return "ReceptorLocalidadSAT"; } }
        public override string Referencia { get { return "ReceptorReferenciaSAT"; } }
        public override string Municipio { get { return "ReceptorMunicipioSAT"; } }
        public override string Estado { get { return "ReceptorEstadoSAT"; } }
        public override string Pais { get { return "ReceptorPaisSAT"; } }
        public override string CodigoPostal { get { return "ReceptorCodigoPostalSAT"; } }

        /// <summary>
        /// Keep these constants identical to the overrides above, because neither list is derived
        /// from the other.
        /// </summary>
        public class Fields
		{
            // Propiedades
            public const string Calle = "ReceptorCalleSAT";
            public const string NumeroExterior = "ReceptorNumeroExteriorSAT";
            public const string NumeroInterior = "ReceptorNumeroInteriorSAT";
            public const string Colonia = "ReceptorColoniaSAT";
            public const string Localidad = "ReceptorLocalidadSAT";
            public const string Referencia = "ReceptorReferenciaSAT";
            public const string Municipio = "ReceptorMunicipioSAT";
            public const string Estado = "ReceptorEstadoSAT";
            public const string Pais = "ReceptorPaisSAT";
            public const string CodigoPostal = "ReceptorCodigoPostalSAT";
        }
	}
}

#pragma warning restore 1591

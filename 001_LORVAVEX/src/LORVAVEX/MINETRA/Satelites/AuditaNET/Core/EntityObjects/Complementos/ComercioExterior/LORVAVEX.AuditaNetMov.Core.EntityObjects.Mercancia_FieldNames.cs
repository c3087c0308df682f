/*
 * Replaces the base CLS_Mercancia field names with SAT-suffixed ones through property overrides,
 * such as FraccionArancelaria becoming FraccionArancelariaSAT. Fields lists the same names as
 * constants.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
	public class CLS_MercanciaSATFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos.CLS_Mercancia.FieldNames
	{

        public CLS_MercanciaSATFieldNames() : base() { }

        /// <summary>
        /// Only the seven members below are overridden. Any other name the base defines is returned
        /// exactly as the base gives it.
        /// </summary>
        public override string NoIdentificacion { get { return "NoIdentificacionSAT"; } }
        public override string FraccionArancelaria { get { return "FraccionArancelariaSAT"; } }
        public override string CantidadAduana { get { return "CantidadAduanaSAT"; } }
        public override string UnidadAduana { get { return "UnidadAduanaSAT"; } }
        public override string ValorUnitarioAduana { get { return "ValorUnitarioAduanaSAT"; } }
        public override string ValorDolares { get { return "ValorDolaresSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }

        /// <summary>
        /// Fields adds an Id constant, Num_Doc, that has no matching override above. The other
        /// seven constants mirror the overrides one for one.
        /// </summary>
        public class Fields
		{
            // Propiedades
            public const string Id = "Num_Doc";
            public const string NoIdentificacion = "NoIdentificacionSAT";
            public const string FraccionArancelaria = "FraccionArancelariaSAT";
            public const string CantidadAduana = "CantidadAduanaSAT";
            public const string UnidadAduana = "UnidadAduanaSAT";
            public const string ValorUnitarioAduana = "ValorUnitarioAduanaSAT";
            public const string ValorDolares = "ValorDolaresSAT";
            public const string OperacionId = "OperacionIdSAT";
        }
    }
}

#pragma warning restore 1591

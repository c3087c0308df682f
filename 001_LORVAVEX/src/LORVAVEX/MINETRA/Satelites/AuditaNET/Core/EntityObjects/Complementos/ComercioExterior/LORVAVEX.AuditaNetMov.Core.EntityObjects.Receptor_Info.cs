/*
 * Gives the CLS_Receptor entity a SAT-named type in this namespace without adding members or
 * changing behavior.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
	using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
	
	public class CLS_ReceptorSATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos.CLS_Receptor
	{
	}
}

#pragma warning restore 1591

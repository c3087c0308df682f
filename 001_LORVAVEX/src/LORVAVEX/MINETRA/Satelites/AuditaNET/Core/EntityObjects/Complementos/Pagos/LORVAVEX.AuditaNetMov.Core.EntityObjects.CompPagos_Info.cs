/*
 * Gives CLS_ComplementosPagosInfo a SAT-named type in this namespace without adding members or
 * changing behavior.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
	
	public class CLS_ComplementosPagos_SATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_ComplementosPagosInfo
	{
	}
}

#pragma warning restore 1591

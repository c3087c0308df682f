/*
 * Gives CLS_Retencion a SAT-named type here, adding nothing to it.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	
	public class CLS_RetencionSATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Retencion
	{
	}
}

#pragma warning restore 1591

/*
 * Gives CLS_Traslado a SAT-named type here, adding nothing to it.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	
	public class CLS_TrasladoSATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Traslado
	{
	}
}

#pragma warning restore 1591

/*
 * Gives CLS_PagosTotales a SAT-named type here, adding nothing to it.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	
	public class CLS_PagosTotalesSATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_PagosTotales
	{
		
	}
}

#pragma warning restore 1591

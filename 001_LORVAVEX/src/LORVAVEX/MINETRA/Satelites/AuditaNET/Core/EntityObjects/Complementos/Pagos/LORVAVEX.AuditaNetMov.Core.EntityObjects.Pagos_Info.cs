/*
 * Gives CLS_Pago a SAT-named type here, adding nothing to it.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	
	public class CLS_PagoSATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Pago
	{
	}
}

#pragma warning restore 1591

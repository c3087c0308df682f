/*
 * Gives CLS_Impuestos a SAT-named type here, adding nothing to it.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{

	public class CLS_ImpuestosSATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_Impuestos
	{
	}
}

#pragma warning restore 1591

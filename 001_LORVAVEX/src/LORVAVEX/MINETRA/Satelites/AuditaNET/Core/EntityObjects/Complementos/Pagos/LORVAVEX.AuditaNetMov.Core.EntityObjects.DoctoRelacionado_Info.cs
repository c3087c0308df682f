/*
 * Gives CLS_DoctoRelacionado a SAT-named type here without adding members or changing behavior.
 */
#pragma warning disable 1591

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
	
	public class CLS_DoctoRelacionadoSATInfo : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_DoctoRelacionado
	{
	}
}

#pragma warning restore 1591

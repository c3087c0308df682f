/*
 * Adds no members to CLS_ImpuestoProducto_Info, giving this namespace its own type name for it.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
	public class CLS_ImpuestoProductoInfo : CLS_ImpuestoProducto_Info
	{
	}
}

/*
 * Adds nothing to the base related-CFDI entity. It gives the SAT side its own distinct type.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_gCFDIRelacionado_SATInfo : CLS_gCFDIRelacionadoInfo
    {
        public CLS_gCFDIRelacionado_SATInfo() : base()
        {
        }
    }
}

/*
 * Adds nothing to the base foreign-trade complement entity. It gives the SAT copy its own type.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_ComercioExteriorSATInfo : CLS_ComercioExteriorInfo
    {
        public CLS_ComercioExteriorSATInfo() : base()
        {

        }
    }
}

/*
 * Adds nothing to the base recipient entity. It gives the SAT copy its own type.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DestinatarioSATInfo : CLS_Destinatario
    {
        public CLS_DestinatarioSATInfo() : base()
        {

        }
    }
}

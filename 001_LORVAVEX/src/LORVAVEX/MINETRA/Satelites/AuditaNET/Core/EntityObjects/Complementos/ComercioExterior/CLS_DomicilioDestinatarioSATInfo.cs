/*
 * Adds nothing to the base recipient-address entity. It gives the SAT copy a distinct type.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DomicilioDestinatarioSATInfo : CLS_DomicilioDestinatario
    {
        public CLS_DomicilioDestinatarioSATInfo() : base()
        {

        }
    }
}

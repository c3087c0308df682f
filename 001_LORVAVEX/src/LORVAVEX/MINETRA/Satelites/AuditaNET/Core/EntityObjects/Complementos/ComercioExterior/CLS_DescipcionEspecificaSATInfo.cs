/*
 * Adds nothing to the base specific-description entity. It only gives the SAT copy a separate
 * type.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DescipcionEspecificaSATInfo : CLS_DescripcionEspecifica
    {
        public CLS_DescipcionEspecificaSATInfo() : base()
        {

        }
    }
}

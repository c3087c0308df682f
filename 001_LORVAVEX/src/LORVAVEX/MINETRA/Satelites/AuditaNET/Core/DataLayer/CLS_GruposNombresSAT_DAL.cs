/*
 * Inherits all data access from CLS_GruposNombresDAL and overrides only FieldName and BookName;
 * unlike its sibling, the book name comes straight from the lookup and does not depend on the base
 * name.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_GruposNombresSAT_DAL : CLS_GruposNombresDAL
    {
        /// <summary>
        /// Created once per data access object, so every FieldName read returns this same instance.
        /// </summary>
        private CLS_GruposNombresSATFieldNames _FieldName = new CLS_GruposNombresSATFieldNames();

        public CLS_GruposNombresSAT_DAL()
        { }

        public override string BookName
        {
            get { return StringLookup.wk(996604196); }
        }

        public override CLS_GruposNombresInfo.FieldNames FieldName
        {
            get { return _FieldName; }
        }
    }
}

/*
 * Inherits all data access from CLS_GruposComprobantesDAL and overrides only two members:
 * FieldName returns its own CLS_GruposComprobantesSATFieldNames set, and BookName is built from
 * the base class's book name.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    public class CLS_GruposComprobantesSAT_DAL : CLS_GruposComprobantesDAL
    {
        private CLS_GruposComprobantesSATFieldNames _FieldName = new CLS_GruposComprobantesSATFieldNames();

        public CLS_GruposComprobantesSAT_DAL()
        { }
        
        public override string BookName
        {
            // The base BookName fills the placeholder in the looked-up pattern, so renaming the
            // base book also changes this one.
            get { return string.Format(StringLookup.wk(996604210), base.BookName); }
        }
        
        public override CLS_GruposComprobantesInfo.FieldNames FieldName
        {
            get { return _FieldName; }
        }
    }
}

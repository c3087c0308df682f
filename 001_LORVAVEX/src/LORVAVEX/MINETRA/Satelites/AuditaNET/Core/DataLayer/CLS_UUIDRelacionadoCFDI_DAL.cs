/*
 * Reuses the Zalrevik CLS_UUIDRelacionadoCFDI_DAL base unchanged, except for the book it targets
 * and the field-name set it exposes, both replaced with AuditaNET's versions through overrides.
 */
using System.Data.SqlClient;
using LORVAVEX.PROCNASA.DataAccess;
using static LORVAVEX.PROCNASA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    internal class CLS_UUIDRelacionadoCFDI_DAL : Zalrevik.Core.DataLayer.CLS_UUIDRelacionadoCFDI_DAL
    {

        public override string BookName
        {
            get
            {
                // Returned for every read of BookName, so base-class code that reads the property
                // sees this book.
                return "UUIDRelacionadoCFDISAT";
            }
            
        }

        /// <summary>
        /// Single AuditaNET info instance handed out as the field-name set; its type has to remain
        /// assignable to the base FieldNames type.
        /// </summary>
        private EntityObjects.CLS_UUIDRelacionadoCFDI_Info _FieldNames = new EntityObjects.CLS_UUIDRelacionadoCFDI_Info();
        public override CLS_UUIDRelacionadoCFDI_Info.FieldNames FieldName
        {
            get
            {
                return _FieldNames;
            }
        }
                
        /// <summary>
        /// The optional connection string, empty by default, is forwarded to the base constructor
        /// unchanged.
        /// </summary>
        public CLS_UUIDRelacionadoCFDI_DAL(string ConnectionString = "")
            : base(ConnectionString)
        {
           
        }
    }
}

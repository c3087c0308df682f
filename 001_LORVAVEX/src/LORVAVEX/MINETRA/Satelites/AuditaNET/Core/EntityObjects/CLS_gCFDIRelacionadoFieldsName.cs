/*
 * Subclasses the related-CFDI FieldNames and overrides the Id, UUID and OperacionId names with SAT
 * column names. Any caller that holds the base FieldNames type gets these names through virtual
 * dispatch.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_gCFDIRelacionadoFieldsName : CLS_gCFDIRelacionadoInfo.FieldNames
    {
        #region Properties

        public override string Id
        {
            get { return "Num_Doc"; }
        }

        public override string UUID
        {
            get { return "UUIDSAT"; }
        }

        public override string OperacionId
        {
            get { return "OperacionIdSAT"; }
        }

        #endregion

        #region Constructors

        public CLS_gCFDIRelacionadoFieldsName()
        {
        }

        #endregion

        #region Subclases

        /// <summary>
        /// Repeats the override values as compile-time constants for places that need a const. Each
        /// must match its property, or the two disagree.
        /// </summary>
        public class Fields
        {
            public const string Id = "Num_Doc";
            public const string UUID = "UUIDSAT";
            public const string OperacionId = "OperacionIdSAT";
        }

        #endregion
    }
}

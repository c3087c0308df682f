/*
 * Supplies AuditaNET's column names for third-party data by overriding the name properties of a
 * base FieldNames type from the Zalrevik namespace. Callers that hold the base type get these
 * names through ordinary virtual dispatch. The nested DataBaseFieldNames repeats the same strings
 * as compile-time constants, which are usable where a property is not, such as in attribute
 * arguments or switch labels.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_ACuentaTercerosFieldNames : LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.CLS_ACuentaTercerosInfo.FieldNames
    {
        public override string Id
        {
            get
            {
                return "NUM_DOC";
            }
        }
        /// <summary>
        /// MaestraId and Id are the two names that differ from the property name; the others are
        /// returned unchanged.
        /// </summary>
        public override string MaestraId
        {
            get
            {
                return "gMaestraSATID";
            }
        }
        public override string RfcACuentaTerceros
        {
            get
            {
                return "RfcACuentaTerceros";
            }
        }
        public override string NombreACuentaTerceros
        {
            get
            {
                return "NombreACuentaTerceros";
            }
        }
        public override string RegimenFiscalACuentaTerceros
        {
            get
            {
                return "RegimenFiscalACuentaTerceros";
            }
        }
        public override string DomicilioFiscalACuentaTerceros
        {
            get
            {
                return "DomicilioFiscalACuentaTerceros";
            }
        }
        /// <summary>
        /// These constants are kept in step with the overrides above by hand only; a change to one
        /// set must be repeated in the other, or the two lookups will disagree.
        /// </summary>
        public class DataBaseFieldNames
        {
            // Db Field Names
            public const string Id = "NUM_DOC";
            public const string MaestraId = "gMaestraSATID";
            public const string RfcACuentaTerceros = "RfcACuentaTerceros";
            public const string NombreACuentaTerceros = "NombreACuentaTerceros";
            public const string RegimenFiscalACuentaTerceros = "RegimenFiscalACuentaTerceros";
            public const string DomicilioFiscalACuentaTerceros = "DomicilioFiscalACuentaTerceros";
        }
    }
}

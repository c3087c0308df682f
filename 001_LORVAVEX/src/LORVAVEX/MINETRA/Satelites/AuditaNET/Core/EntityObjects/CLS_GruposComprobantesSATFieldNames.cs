/*
 * Supplies SAT-suffixed names for the grouped comprobante fields by overriding the inherited
 * CLS_GruposComprobantesInfo.FieldNames properties. Code holding the base type therefore gets
 * these names instead. DataBaseFieldName repeats the same strings as constants for places that
 * need compile-time values.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_GruposComprobantesSATFieldNames : CLS_GruposComprobantesInfo.FieldNames
    {
        #region "  Constantes  "
        /// <summary>
        /// Id alone keeps "NUM_DOC" without the SAT suffix.
        /// </summary>
        public class DataBaseFieldName
        {
            public const string Id = "NUM_DOC";
            public const string UUID = "UUIDSAT";
            public const string gMaestraId = "gMaestraIdSAT";
            public const string GruposNombreId = "GruposNombreIdSAT";
            public const string Año = "AñoSAT";
            public const string Mes = "MesSAT";
            public const string RFC = "RFCSAT";
            public const string Monto = "MontoSAT";
        }
        #endregion

        #region "  Propiedades  "

        /// <summary>
        /// Each override returns its own literal rather than the matching DataBaseFieldName
        /// constant, so renaming a field means changing both places.
        /// </summary>
        public override string Año
        {
            get
            {
                return "AñoSAT";
            }
        }

        public override string gMaestraId
        {
            get
            {
                return "gMaestraIdSAT";
            }
        }

        public override string GruposNombreId
        {
            get
            {
                return "GruposNombreIdSAT";
            }
        }

        public override string Id
        {
            get
            {
                return "NUM_DOC";
            }
        }

        public override string Mes
        {
            get
            {
                return "MesSAT";
            }
        }

        public override string UUID
        {
            get
            {
                return "UUIDSAT";
            }
        }

        public override string RFC
        {
            get
            {
                return "RFCSAT";
            }
        }

        public override string Monto
        {
            get
            {
                return "MontoSAT";
            }
        }
        #endregion
    }
}

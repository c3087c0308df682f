/*
 * Overrides the recipient FieldNames so each name becomes a column with the Destinatario prefix
 * and the SAT suffix.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DestinatarioSATFieldNames : CLS_Destinatario.FieldNames
    {
        #region Propiedades

        /// <summary>
        /// The Destinatario prefix keeps these columns apart from the receptor columns of the
        /// comprobante.
        /// </summary>
        public override string NumRegIdTrib
        {
            get { return "DestinatarioNumRegIdTribSAT"; }
        }

        public override string Rfc
        {
            get { return "DestinatarioRfcSAT"; }
        }

        public override string Curp
        {
            get { return "DestinatarioCurpSAT"; }
        }

        public override string Nombre
        {
            get { return "DestinatarioNombreSAT"; }
        }
        #endregion Propiedades

        #region subClassess

        /// <summary>
        /// Must stay equal to the overrides above.
        /// </summary>
        public class Fields
        {
            public const string NumRegIdTrib = "DestinatarioNumRegIdTribSAT";
            public const string Rfc = "DestinatarioRfcSAT";
            public const string Curp = "DestinatarioCurpSAT";
            public const string Nombre = "DestinatarioNombreSAT";
        }
        #endregion
    }
}

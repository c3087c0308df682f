/*
 * Overrides the recipient-address FieldNames so each address part resolves to a column named
 * Destinatario plus the part plus SAT. Through these overrides, code holding the base type reads
 * the SAT address columns. Fields repeats all of them as constants.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_DomicilioDestinatarioSATFieldNames : CLS_DomicilioDestinatario.FieldNames
    {
        #region Propiedades

        /// <summary>
        /// Shares the Destinatario prefix with the recipient name columns, so one record can hold
        /// both the name and the address.
        /// </summary>
        public override string Calle
        {
            get { return "DestinatarioCalleSAT"; }
        }

        public override string NumeroExterior
        {
            get { return "DestinatarioNumeroExteriorSAT"; }
        }

        public override string NumeroInterior
        {
            get { return "DestinatarioNumeroInteriorSAT"; }
        }

        public override string Colonia
        {
            get { return "DestinatarioColoniaSAT"; }
        }

        public override string Localidad
        {
            get { return "DestinatarioLocalidadSAT"; }
        }

        public override string Referencia
        {
            get { return "DestinatarioReferenciaSAT"; }
        }

        public override string Municipio
        {
            get { return "DestinatarioMunicipioSAT"; }
        }

        public override string Estado
        {
            get { return "DestinatarioEstadoSAT"; }
        }

        public override string Pais
        {
            get { return "DestinatarioPaisSAT"; }
        }

        public override string CodigoPostal
        {
            get { return "DestinatarioCodigoPostalSAT"; }
        }
        #endregion

        #region subClassess

        /// <summary>
        /// Each constant must equal its override above, or constant-based and property-based
        /// lookups will name different columns.
        /// </summary>
        public class Fields
        {
            public const string Calle = "DestinatarioCalleSAT";
            public const string NumeroExterior = "DestinatarioNumeroExteriorSAT";
            public const string NumeroInterior = "DestinatarioNumeroInteriorSAT";
            public const string Colonia = "DestinatarioColoniaSAT";
            public const string Localidad = "DestinatarioLocalidadSAT";
            public const string Referencia = "DestinatarioReferenciaSAT";
            public const string Municipio = "DestinatarioMunicipioSAT";
            public const string Estado = "DestinatarioEstadoSAT";
            public const string Pais = "DestinatarioPaisSAT";
            public const string CodigoPostal = "DestinatarioCodigoPostalSAT";
        }
        #endregion 
    }
}

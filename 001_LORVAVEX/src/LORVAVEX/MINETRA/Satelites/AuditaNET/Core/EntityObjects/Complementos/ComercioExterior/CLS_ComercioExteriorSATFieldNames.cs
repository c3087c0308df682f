/*
 * Supplies the SAT column names for the foreign-trade complement by overriding the base FieldNames
 * properties. Code written against the base type then reads these columns. Each name is the
 * property name with SAT appended. DataBaseFieldName repeats the overrides as constants and adds
 * an ID key, NUM_DOC, which has no override here. Keep each constant equal to its property when
 * renaming a column.
 */
using System;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.ComercioExterior
{
    public class CLS_ComercioExteriorSATFieldNames : CLS_ComercioExteriorInfo.FieldNames
    {
        #region Propiedades

        public override string CertificadoOrigen
        {
            get { return "CertificadoOrigenSAT"; }
        }

        public override string ClaveDePedimento
        {
            get { return "ClaveDePedimentoSAT"; }
        }

        public override string Incoterm
        {
            get { return "IncotermSAT"; }
        }

        public override string MotivoTraslado
        {
            get { return "MotivoTrasladoSAT"; }
        }

        public override string NumCertificadoOrigen
        {
            get { return "NumCertificadoOrigenSAT"; }
        }

        public override string NumeroExportadorConfiable
        {
            get { return "NumeroExportadorConfiableSAT"; }
        }

        public override string Observaciones
        {
            get { return "ObservacionesSAT"; }
        }

        public override string OperacionBookId
        {
            get { return "OperacionBookIdSAT"; }
        }

        public override string OperacionGenericId
        {
            get { return "OperacionGenericIdSAT"; }
        }

        /// <summary>
        /// The same OperacionIdSAT column name appears in the related-CFDI and specific-description
        /// name classes.
        /// </summary>
        public override string OperacionId
        {
            get { return "OperacionIdSAT"; }
        }

        public override string Subdivision
        {
            get { return "SubdivisionSAT"; }
        }

        public override string TipoCambioUSD
        {
            get { return "TipoCambioUSDSAT"; }
        }

        public override string TipoOperacion
        {
            get { return "TipoOperacionSAT"; }
        }

        public override string TotalUSD
        {
            get { return "TotalUSDSAT"; }
        }

        /// <summary>
        /// The same VersionSAT string is used for VersionCFDI in the master SAT names.
        /// </summary>
        public override string Version
        {
            get { return "VersionSAT"; }
        }

        #endregion properties

        #region subClasses

        /// <summary>
        /// Apart from ID, every constant equals one override above.
        /// </summary>
        public class DataBaseFieldName
        {
            /// <summary>
            /// Upper-case NUM_DOC, unlike Num_doc in the master names and Num_Doc in the
            /// comprobante and related-CFDI names.
            /// </summary>
            public const string ID = "NUM_DOC";
            public const string CertificadoOrigen = "CertificadoOrigenSAT";
            public const string ClaveDePedimento = "ClaveDePedimentoSAT";
            public const string Incoterm = "IncotermSAT";
            public const string MotivoTraslado = "MotivoTrasladoSAT";
            public const string NumCertificadoOrigen = "NumCertificadoOrigenSAT";
            public const string NumeroExportadorConfiable = "NumeroExportadorConfiableSAT";
            public const string Observaciones = "ObservacionesSAT";
            public const string OperacionBookId = "OperacionBookIdSAT";
            public const string OperacionGenericId = "OperacionGenericIdSAT";
            public const string OperacionId = "OperacionIdSAT";
            public const string Subdivision = "SubdivisionSAT";
            public const string TipoCambioUSD = "TipoCambioUSDSAT";
            public const string TipoOperacion = "TipoOperacionSAT";
            public const string TotalUSD = "TotalUSDSAT";
            public const string Version = "VersionSAT";
        }
        #endregion
    }
}

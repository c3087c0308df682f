/*
 * Supplies the column names for the SAT copy of a comprobante. It overrides every name property of
 * the base FieldNames, so code written against the base type reads the SAT columns when handed
 * this subclass. Most names are the base property name with SAT appended. Some names are built
 * differently, and those exceptions are marked below. DatabaseFieldNames repeats every override as
 * a const so the same names work where a compile-time constant is needed. Each constant must hold
 * the same string as its property.
 */
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_gComprobanteSATFieldNames : CLS_gComprobanteInfo.FieldNames
    {
        #region propertes
        public override string CantidadConLetra
        {
            get { return "CantidadConLetraSAT"; }
        }

        public override string CondicionesDePago
        {
            get { return "CondicionesDePagoSAT"; }
        }

        public override string Descuento
        {
            get { return "DescuentoSAT"; }
        }

        public override string EmisorCalle
        {
            get { return "EmisorCalleSAT"; }
        }

        public override string EmisorCodigoPostal
        {
            get { return "EmisorCodigoPostalSAT"; }
        }

        public override string EmisorColonia
        {
            get { return "EmisorColoniaSAT"; }
        }

        public override string EmisorEstado
        {
            get { return "EmisorEstadoSAT"; }
        }

        public override string EmisorMunicipio
        {
            get { return "EmisorMunicipioSAT"; }
        }

        public override string EmisorNoExterior
        {
            get { return "EmisorNoExteriorSAT"; }
        }

        public override string EmisorPais
        {
            get { return "EmisorPaisSAT"; }
        }

        public override string EmisorRazonSocial
        {
            get { return "EmisorRazonSocialSAT"; }
        }

        public override string EmisorRFC
        {
            get { return "EmisorRFCSAT"; }
        }

        public override string FechaTimbrado
        {
            get { return "FechaTimbradoSAT"; }
        }

        public override string Folio
        {
            get { return "FolioSAT"; }
        }

        public override string FormaDePago
        {
            get { return "FormaDePagoSAT"; }
        }

        /// <summary>
        /// Returns Num_Doc, which has no SAT suffix. This key name is shared with the other SAT
        /// name classes, though the casing differs between classes.
        /// </summary>
        public override string Id
        {
            get { return "Num_Doc"; }
        }

        /// <summary>
        /// Written as a block-bodied getter, but it works like the other overrides and returns a
        /// fixed string.
        /// </summary>
        public override string IdgMaestra
        {
            get
            {
                return "IdgMaestraSAT";
            }
        }

        public override string Iva
        {
            get { return "IvaSAT"; }
        }

        /// <summary>
        /// The SAT prefix comes first here, so the column is SATNoCertificadoSAT and not
        /// NoCertificadoSATSAT.
        /// </summary>
        public override string NoCertificadoSAT
        {
            get { return "SATNoCertificadoSAT"; }
        }

        public override string ReceptorCalle
        {
            get { return "ReceptorCalleSAT"; }
        }

        public override string ReceptorCodigoPostal
        {
            get { return "ReceptorCodigoPostalSAT"; }
        }

        public override string ReceptorColonia
        {
            get { return "ReceptorColoniaSAT"; }
        }

        public override string ReceptorEstado
        {
            get { return "ReceptorEstadoSAT"; }
        }

        public override string ReceptorMunicipio
        {
            get { return "ReceptorMunicipioSAT"; }
        }

        public override string ReceptorNoExterior
        {
            get { return "ReceptorNoExteriorSAT"; }
        }

        public override string ReceptorPais
        {
            get { return "ReceptorPaisSAT"; }
        }

        public override string ReceptorRazonSocial
        {
            get { return "ReceptorRazonSocialSAT"; }
        }

        public override string ReceptorRFC
        {
            get { return "ReceptorRFCSAT"; }
        }

        public override string SelloCFD
        {
            get { return "SelloCFDSAT"; }
        }

        /// <summary>
        /// As with NoCertificadoSAT, the SAT prefix is put in front and the SAT suffix is kept at
        /// the end.
        /// </summary>
        public override string SelloSAT
        {
            get { return "SATSelloSAT"; }
        }

        public override string Serie
        {
            get { return "SerieSAT"; }
        }

        public override string Subtotal
        {
            get { return "SubtotalSAT"; }
        }

        public override string Total
        {
            get { return "TotalSAT"; }
        }

        public override string UUID
        {
            get { return "UUIDSAT"; }
        }

        public override string Confirmacion
        {
            get { return "ConfirmacionSAT"; }
        }

        /// <summary>
        /// The column drops the CfdiRelacionado part of the property name and keeps only
        /// TipoRelacion plus the suffix.
        /// </summary>
        public override string CfdiRelacionadoTipoRelacion
        {
            get { return "TipoRelacionSAT"; }
        }

        public override string CfdiRelacionadoUUID
        {
            get { return "CfdiRelacionadoUUIDSAT"; }
        }

        public override string ReceptorResidenciafiscal
        {
            get { return "ReceptorResidenciafiscalSAT"; }
        }

        public override string ReceptorNumRegIdTrib
        {
            get { return "ReceptorNumRegIdTribSAT"; }
        }

        public override string ReceptorUsoCFDI
        {
            get { return "ReceptorUsoCFDISAT"; }
        }

        /// <summary>
        /// The property name already ends in SAT, so no second suffix is added.
        /// </summary>
        public override string PeriodicidadSAT
        {
            get { return "PeriodicidadSAT"; }
        }

        /// <summary>
        /// Meses, Anio, EmisorFacAtrAdquerente, Exportacion, DomicilioFiscalReceptor and
        /// RegimenFiscalReceptor carry no SAT suffix. Their column names equal the plain words.
        /// </summary>
        public override string Meses
        {
            get { return "Meses"; }
        }

        public override string Anio
        {
            get { return "Anio"; }
        }

        /// <summary>
        /// The property is spelled Adquerente, but the returned column and its matching constant
        /// are spelled Adquirente.
        /// </summary>
        public override string EmisorFacAtrAdquerente
        {
            get { return "EmisorFacAtrAdquirente"; }
        }
        /// <summary>
        /// The column name has no SAT suffix.
        /// </summary>
        public override string Exportacion
        {
            get { return "Exportacion"; }
        }
        public override string DomicilioFiscalReceptor
        {
            get { return "DomicilioFiscalReceptor"; }
        }
        public override string RegimenFiscalReceptor
        {
            get { return "RegimenFiscalReceptor"; }
        }
        /// <summary>
        /// Holds the const twins of the overrides above. When a column is renamed, update both the
        /// override and the constant.
        /// </summary>
        public class DatabaseFieldNames
        {
            /// <summary>
            /// Uses the same Num_Doc casing as the Id override.
            /// </summary>
            public const string Id = "Num_Doc";
            public const string IdgMaestra = "IdgMaestraSAT";
            public const string Serie = "SerieSAT";
            public const string Folio = "FolioSAT";
            public const string UUID = "UUIDSAT";
            public const string NoCertificadoSAT = "SATNoCertificadoSAT";
            public const string FechaTimbrado = "FechaTimbradoSAT";
            public const string Confirmacion = "ConfirmacionSAT";
            public const string CfdiRelacionadoTipoRelacion = "TipoRelacionSAT";
            public const string CfdiRelacionadoUUID = "CfdiRelacionadoUUIDSAT";
            public const string EmisorRFC = "EmisorRFCSAT";
            public const string EmisorRazonSocial = "EmisorRazonSocialSAT";
            public const string EmisorCalle = "EmisorCalleSAT";
            public const string EmisorNoExterior = "EmisorNoExteriorSAT";
            public const string EmisorColonia = "EmisorColoniaSAT";
            public const string EmisorCodigoPostal = "EmisorCodigoPostalSAT";
            public const string EmisorMunicipio = "EmisorMunicipioSAT";
            public const string EmisorEstado = "EmisorEstadoSAT";
            public const string EmisorPais = "EmisorPaisSAT";
            public const string ReceptorRFC = "ReceptorRFCSAT";
            public const string ReceptorRazonSocial = "ReceptorRazonSocialSAT";
            public const string ReceptorCalle = "ReceptorCalleSAT";
            public const string ReceptorNoExterior = "ReceptorNoExteriorSAT";
            public const string ReceptorColonia = "ReceptorColoniaSAT";
            public const string ReceptorCodigoPostal = "ReceptorCodigoPostalSAT";
            public const string ReceptorMunicipio = "ReceptorMunicipioSAT";
            public const string ReceptorEstado = "ReceptorEstadoSAT";
            public const string ReceptorPais = "ReceptorPaisSAT";
            public const string ReceptorResidenciafiscal = "ReceptorResidenciafiscalSAT";
            public const string ReceptorNumRegIdTrib = "ReceptorNumRegIdTribSAT";
            public const string ReceptorUsoCFDI = "ReceptorUsoCFDISAT";
            public const string CondicionesDePago = "CondicionesDePagoSAT";
            public const string FormaDePago = "FormaDePagoSAT";
            public const string CantidadConLetra = "CantidadConLetraSAT";
            public const string Subtotal = "SubtotalSAT";
            public const string Descuento = "DescuentoSAT";
            public const string Iva = "IvaSAT";
            public const string Total = "TotalSAT";
            public const string SelloCFD = "SelloCFDSAT";
            public const string SelloSAT = "SATSelloSAT";
            public const string PeriodicidadSAT = "PeriodicidadSAT";
            public const string Meses = "Meses";
            public const string Anio = "Anio";
            /// <summary>
            /// The constant is spelled Adquirente, as the column is, which differs from the
            /// override property EmisorFacAtrAdquerente.
            /// </summary>
            public const string EmisorFacAtrAdquirente = "EmisorFacAtrAdquirente";
            public const string Exportacion = "Exportacion";
            public const string DomicilioFiscalReceptor = "DomicilioFiscalReceptor";
            public const string RegimenFiscalReceptor = "RegimenFiscalReceptor";
        }
        #endregion
    }
}

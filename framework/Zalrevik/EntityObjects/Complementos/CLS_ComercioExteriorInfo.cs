using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Complemento de comercio exterior.
    /// </summary>
    public class CLS_ComercioExteriorInfo
    {
        #region Propiedades
        public string Version { get; set; }
        public string MotivoTraslado { get; set; }
        public string TipoOperacion { get; set; }
        public string ClaveDePedimento { get; set; }
        public int? CertificadoOrigen { get; set; }
        public string NumCertificadoOrigen { get; set; }
        public string NumeroExportadorConfiable { get; set; }
        public string Incoterm { get; set; }
        public int? Subdivision { get; set; }
        public string Observaciones { get; set; }
        public decimal TipoCambioUSD { get; set; }
        public decimal TotalUSD { get; set; }
        public CLS_Emisor Emisor { get; set; } = new CLS_Emisor();
        public CLS_Propietario Propietario { get; set; } = new CLS_Propietario();
        public CLS_Receptor Receptor { get; set; } = new CLS_Receptor();
        public CLS_Destinatario Destinatario { get; set; } = new CLS_Destinatario();
        public List<CLS_Mercancia> Mercancias { get; set; } = new List<CLS_Mercancia>();
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string CertificadoOrigen { get { return "CertificadoOrigen"; } }
            public virtual string ClaveDePedimento { get { return "ClaveDePedimento"; } }
            public virtual string Incoterm { get { return "Incoterm"; } }
            public virtual string MotivoTraslado { get { return "MotivoTraslado"; } }
            public virtual string NumCertificadoOrigen { get { return "NumCertificadoOrigen"; } }
            public virtual string NumeroExportadorConfiable { get { return "NumeroExportadorConfiable"; } }
            public virtual string Observaciones { get { return "Observaciones"; } }
            public virtual string OperacionBookId { get { return "OperacionBookId"; } }
            public virtual string OperacionGenericId { get { return "OperacionGenericId"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string Subdivision { get { return "Subdivision"; } }
            public virtual string TipoCambioUSD { get { return "TipoCambioUSD"; } }
            public virtual string TipoOperacion { get { return "TipoOperacion"; } }
            public virtual string TotalUSD { get { return "TotalUSD"; } }
            public virtual string Version { get { return "Version"; } }
        }

        #endregion
    }
}

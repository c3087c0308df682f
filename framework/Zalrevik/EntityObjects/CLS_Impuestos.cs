using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Impuestos de un pago.
    /// </summary>
    public class CLS_Impuestos
    {
        #region Propiedades
        public string TotalImpuestosRetenidos { get; set; }
        public string TotalImpuestosTrasladados { get; set; }
        public List<CLS_Retencion> Retenciones { get; set; } = new List<CLS_Retencion>();
        public List<CLS_Traslado> Traslados { get; set; } = new List<CLS_Traslado>();
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string ID { get { return "ID"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string TotalImpuestosRetenidos { get { return "TotalImpuestosRetenidos"; } }
            public virtual string TotalImpuestosTrasladados { get { return "TotalImpuestosTrasladados"; } }
        }

        #endregion
    }
}

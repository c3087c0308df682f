using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Retención de los impuestos de un pago.
    /// </summary>
    public class CLS_Retencion
    {
        #region Propiedades
        public string Impuesto { get; set; }
        public string Importe { get; set; }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string ID { get { return "ID"; } }
            public virtual string Importe { get { return "Importe"; } }
            public virtual string Impuesto { get { return "Impuesto"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string Retencion { get { return "Retencion"; } }
            public virtual string TasaOCuota { get { return "TasaOCuota"; } }
            public virtual string TipoFactor { get { return "TipoFactor"; } }
        }

        #endregion
    }
}

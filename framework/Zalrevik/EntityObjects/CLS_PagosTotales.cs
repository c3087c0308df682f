using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Totales del complemento de pagos 2.0.
    /// </summary>
    public class CLS_PagosTotales
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string ID { get { return "ID"; } }
            public virtual string MontoTotalPagos { get { return "MontoTotalPagos"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string TotalRetencionesIEPS { get { return "TotalRetencionesIEPS"; } }
            public virtual string TotalRetencionesISR { get { return "TotalRetencionesISR"; } }
            public virtual string TotalRetencionesIVA { get { return "TotalRetencionesIVA"; } }
            public virtual string TotalTrasladosBaseIVA0 { get { return "TotalTrasladosBaseIVA0"; } }
            public virtual string TotalTrasladosBaseIVA16 { get { return "TotalTrasladosBaseIVA16"; } }
            public virtual string TotalTrasladosBaseIVA8 { get { return "TotalTrasladosBaseIVA8"; } }
            public virtual string TotalTrasladosBaseIVAExento { get { return "TotalTrasladosBaseIVAExento"; } }
            public virtual string TotalTrasladosImpuestoIVA0 { get { return "TotalTrasladosImpuestoIVA0"; } }
            public virtual string TotalTrasladosImpuestoIVA16 { get { return "TotalTrasladosImpuestoIVA16"; } }
            public virtual string TotalTrasladosImpuestoIVA8 { get { return "TotalTrasladosImpuestoIVA8"; } }
        }

        #endregion
    }
}

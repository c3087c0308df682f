using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Documento relacionado con un pago.
    /// </summary>
    public class CLS_DoctoRelacionado
    {
        #region Propiedades
        public string IdDocumento { get; set; }
        public string Serie { get; set; }
        public string Folio { get; set; }
        public string MonedaDR { get; set; }
        public string TipoCambioDR { get; set; }
        public string MetodoDePagoDR { get; set; }
        public string NumParcialidad { get; set; }
        public string ImpSaldoAnt { get; set; }
        public string ImpPagado { get; set; }
        public string ImpSaldoInsoluto { get; set; }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Folio { get { return "Folio"; } }
            public virtual string ID { get { return "ID"; } }
            public virtual string IdDocumento { get { return "IdDocumento"; } }
            public virtual string ImpPagado { get { return "ImpPagado"; } }
            public virtual string ImpSaldoAnt { get { return "ImpSaldoAnt"; } }
            public virtual string ImpSaldoInsoluto { get { return "ImpSaldoInsoluto"; } }
            public virtual string MetodoDePagoDR { get { return "MetodoDePagoDR"; } }
            public virtual string MonedaDR { get { return "MonedaDR"; } }
            public virtual string NumParcialidad { get { return "NumParcialidad"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string Serie { get { return "Serie"; } }
            public virtual string TipoCambioDR { get { return "TipoCambioDR"; } }
        }

        #endregion
    }
}

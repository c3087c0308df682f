using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Comprobante asignado a un grupo.
    /// </summary>
    public class CLS_GruposComprobantesInfo
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Año { get { return "Año"; } }
            public virtual string GruposNombreId { get { return "GruposNombreId"; } }
            public virtual string Id { get { return "Id"; } }
            public virtual string Mes { get { return "Mes"; } }
            public virtual string Monto { get { return "Monto"; } }
            public virtual string RFC { get { return "RFC"; } }
            public virtual string UUID { get { return "UUID"; } }
            public virtual string gMaestraId { get { return "gMaestraId"; } }
        }

        #endregion
    }
}

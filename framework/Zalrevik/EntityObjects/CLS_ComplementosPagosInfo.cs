using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Complemento de recepción de pagos.
    /// </summary>
    public class CLS_ComplementosPagosInfo
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Id { get { return "Id"; } }
            public virtual string OperacionBookId { get { return "OperacionBookId"; } }
            public virtual string OperacionGenericId { get { return "OperacionGenericId"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string Version { get { return "Version"; } }
        }

        #endregion
    }
}

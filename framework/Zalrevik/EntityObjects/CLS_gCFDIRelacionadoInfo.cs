using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// CFDI relacionado con un comprobante.
    /// </summary>
    public class CLS_gCFDIRelacionadoInfo
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Id { get { return "Id"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string UUID { get { return "UUID"; } }
        }

        #endregion
    }
}

using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// UUID relacionado con un CFDI.
    /// </summary>
    public class CLS_UUIDRelacionadoCFDI_Info
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Id { get { return "Id"; } }
            public virtual string IdOperacion { get { return "IdOperacion"; } }
            public virtual string IdTipo { get { return "IdTipo"; } }
            public virtual string TipoRelacion { get { return "TipoRelacion"; } }
            public virtual string UUIDMaestra { get { return "UUIDMaestra"; } }
            public virtual string UUIDRelacionado { get { return "UUIDRelacionado"; } }
        }

        #endregion
    }
}

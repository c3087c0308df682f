using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Tipo de relación entre CFDI (catálogo).
    /// </summary>
    public class CLS_TipoRelacionCFDI_Info
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Id { get { return "Id"; } }
            public virtual string IdOperacion { get { return "IdOperacion"; } }
            public virtual string Tipo { get { return "Tipo"; } }
            public virtual string UUIDMaestra { get { return "UUIDMaestra"; } }
        }

        #endregion
    }
}

using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Nombre de un grupo de comprobantes.
    /// </summary>
    public class CLS_GruposNombresInfo
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string AnioGrupo { get { return "AnioGrupo"; } }
            public virtual string Descripcion { get { return "Descripcion"; } }
            public virtual string Id { get { return "Id"; } }
            public virtual string MesGrupo { get { return "MesGrupo"; } }
            public virtual string Nombre { get { return "Nombre"; } }
        }

        #endregion
    }
}

using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Agrupación (clasificación) de comprobantes.
    /// </summary>
    public class CLS_AgrupacionesInfo
    {
        #region Propiedades
        public int Id { get; set; }
        public string Descripcion { get; set; }
        public string ClaveAgrupacionSAT { get; set; }
        public string TipoAgrupacion { get; set; }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Descripcion { get { return "Descripcion"; } }
            public virtual string Id { get { return "Id"; } }
            public virtual string IsDefault { get { return "IsDefault"; } }
            public virtual string Nombre { get { return "Nombre"; } }
            public virtual string Origen { get { return "Origen"; } }
            public virtual string ParentId { get { return "ParentId"; } }
            public virtual string PrintFormaName { get { return "PrintFormaName"; } }
            public virtual string TipoComprobante { get { return "TipoComprobante"; } }
        }

        #endregion
    }
}

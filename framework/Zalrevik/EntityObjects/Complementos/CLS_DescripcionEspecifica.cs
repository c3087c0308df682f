using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Descripción específica de una mercancía.
    /// </summary>
    public class CLS_DescripcionEspecifica
    {
        #region Propiedades
        public string Marca { get; set; }
        public string Modelo { get; set; }
        public string SubModelo { get; set; }
        public string NumeroSerie { get; set; }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Marca { get { return "Marca"; } }
            public virtual string Modelo { get { return "Modelo"; } }
            public virtual string NumeroSerie { get { return "NumeroSerie"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string SubModelo { get { return "SubModelo"; } }
        }

        #endregion
    }
}

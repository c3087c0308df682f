using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Emisor del complemento de comercio exterior.
    /// </summary>
    public class CLS_Emisor
    {
        #region Propiedades
        public string Curp { get; set; }
        public CLS_DomicilioEmisor Domicilio { get; set; } = new CLS_DomicilioEmisor();
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Curp { get { return "Curp"; } }
        }

        #endregion
    }
}

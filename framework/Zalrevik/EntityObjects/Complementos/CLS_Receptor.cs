using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Receptor del complemento de comercio exterior.
    /// </summary>
    public class CLS_Receptor
    {
        #region Propiedades
        public string Curp { get; set; }
        public string NumRegIdTrib { get; set; }
        public CLS_DomicilioReceptor Domicilio { get; set; } = new CLS_DomicilioReceptor();
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Curp { get { return "Curp"; } }
            public virtual string NumRegIdTrib { get { return "NumRegIdTrib"; } }
        }

        #endregion
    }
}

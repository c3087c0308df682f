using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Propietario de la mercancía.
    /// </summary>
    public class CLS_Propietario
    {
        #region Propiedades
        public string NumRegIdTrib { get; set; }
        public string ResidenciaFiscal { get; set; }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string PropietarioNumRegIdTrib { get { return "PropietarioNumRegIdTrib"; } }
            public virtual string ResidenciaFiscal { get { return "ResidenciaFiscal"; } }
        }

        #endregion
    }
}

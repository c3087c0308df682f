using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Mercancía del complemento de comercio exterior.
    /// </summary>
    public class CLS_Mercancia
    {
        #region Propiedades
        public string NoIdentificacion { get; set; }
        public string FraccionArancelaria { get; set; }
        public decimal CantidadAduana { get; set; }
        public string UnidadAduana { get; set; }
        public decimal ValorUnitarioAduana { get; set; }
        public decimal ValorDolares { get; set; }
        public List<CLS_DescripcionEspecifica> DescripcionesEspecificas { get; set; } = new List<CLS_DescripcionEspecifica>();
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string CantidadAduana { get { return "CantidadAduana"; } }
            public virtual string FraccionArancelaria { get { return "FraccionArancelaria"; } }
            public virtual string NoIdentificacion { get { return "NoIdentificacion"; } }
            public virtual string OperacionId { get { return "OperacionId"; } }
            public virtual string UnidadAduana { get { return "UnidadAduana"; } }
            public virtual string ValorDolares { get { return "ValorDolares"; } }
            public virtual string ValorUnitarioAduana { get { return "ValorUnitarioAduana"; } }
        }

        #endregion
    }
}

using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Texto XML de un CFD.
    /// </summary>
    public class CLS_ComprobanteInfo
    {
        #region Propiedades
        public string CFDXML { get; set; }
        #endregion
    }
}

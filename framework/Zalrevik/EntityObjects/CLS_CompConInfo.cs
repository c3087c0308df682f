using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Compañía que lleva el control de operaciones.
    /// </summary>
    public class CLS_CompConInfo
    {
        #region Propiedades
        public string Rfc { get; set; }
        #endregion
    }
}

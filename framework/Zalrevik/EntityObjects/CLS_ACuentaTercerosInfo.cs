using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Datos del contribuyente a cuenta de terceros de un concepto.
    /// </summary>
    public class CLS_ACuentaTercerosInfo
    {
        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string DomicilioFiscalACuentaTerceros { get { return "DomicilioFiscalACuentaTerceros"; } }
            public virtual string Id { get { return "Id"; } }
            public virtual string MaestraId { get { return "MaestraId"; } }
            public virtual string NombreACuentaTerceros { get { return "NombreACuentaTerceros"; } }
            public virtual string RegimenFiscalACuentaTerceros { get { return "RegimenFiscalACuentaTerceros"; } }
            public virtual string RfcACuentaTerceros { get { return "RfcACuentaTerceros"; } }
        }

        #endregion
    }
}

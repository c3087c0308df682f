using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Destinatario de la mercancía.
    /// </summary>
    public class CLS_Destinatario
    {
        #region Propiedades
        public string NumRegIdTrib { get; set; }
        public string Rfc { get; set; }
        public string Curp { get; set; }
        public string Nombre { get; set; }
        public CLS_DomicilioDestinatario Domicilio { get; set; } = new CLS_DomicilioDestinatario();
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Curp { get { return "Curp"; } }
            public virtual string Nombre { get { return "Nombre"; } }
            public virtual string NumRegIdTrib { get { return "NumRegIdTrib"; } }
            public virtual string Rfc { get { return "Rfc"; } }
        }

        #endregion
    }
}

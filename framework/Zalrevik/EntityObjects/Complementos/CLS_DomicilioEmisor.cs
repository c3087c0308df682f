using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.Complementos
{
    /// <summary>
    /// Domicilio del emisor.
    /// </summary>
    public class CLS_DomicilioEmisor
    {
        #region Propiedades
        public string Calle { get; set; }
        public string NumeroExterior { get; set; }
        public string NumeroInterior { get; set; }
        public string Colonia { get; set; }
        public string Localidad { get; set; }
        public string Referencia { get; set; }
        public string Municipio { get; set; }
        public string Estado { get; set; }
        public string Pais { get; set; }
        public string CodigoPostal { get; set; }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Calle { get { return "Calle"; } }
            public virtual string CodigoPostal { get { return "CodigoPostal"; } }
            public virtual string Colonia { get { return "Colonia"; } }
            public virtual string Estado { get { return "Estado"; } }
            public virtual string Localidad { get { return "Localidad"; } }
            public virtual string Municipio { get { return "Municipio"; } }
            public virtual string NumeroExterior { get { return "NumeroExterior"; } }
            public virtual string NumeroInterior { get { return "NumeroInterior"; } }
            public virtual string Pais { get { return "Pais"; } }
            public virtual string Referencia { get { return "Referencia"; } }
        }

        #endregion
    }
}

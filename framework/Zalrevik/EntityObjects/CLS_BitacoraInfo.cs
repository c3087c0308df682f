using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects
{
    /// <summary>
    /// Evento de la bitácora de importación.
    /// </summary>
    public class CLS_BitacoraInfo
    {
        #region Propiedades
        public int Id { get; set; }
        public DateTime FechaImportacion { get; set; }
        public string FileName { get; set; }
        public string FullFileName { get; set; }
        public string XML { get; set; }
        public string Message { get; set; }
        public int IdgMaestra { get; set; }
        public string Origen { get; set; }
        public string Usuario { get; set; }
        public string Evento { get; set; }
        public DateTime FechaDeEvento { get; set; }
        public int SolicitudId { get; set; }
        /// <summary>Texto del evento de un CFDI importado.</summary>
        public string TXT_CFDIMPORTADO { get { return "CFDI importado"; } }
        /// <summary>Texto del evento de un CFDI importado desde la web.</summary>
        public string TXT_CFDIMPORTADO_WEB { get { return "CFDI importado desde la web"; } }
        #endregion

        #region Subclasses

        /// <summary>
        /// Nombres de los campos del libro; cada satélite los sobrescribe con los de su libro.
        /// </summary>
        public class FieldNames
        {
            public virtual string Evento { get { return "Evento"; } }
            public virtual string FechaDeEvento { get { return "FechaDeEvento"; } }
            public virtual string FechaImportacion { get { return "FechaImportacion"; } }
            public virtual string FileName { get { return "FileName"; } }
            public virtual string FullFileName { get { return "FullFileName"; } }
            public virtual string Id { get { return "Id"; } }
            public virtual string IdgMaestra { get { return "IdgMaestra"; } }
            public virtual string Message { get { return "Message"; } }
            public virtual string Origen { get { return "Origen"; } }
            public virtual string SolicitudId { get { return "SolicitudId"; } }
            public virtual string Usuario { get { return "Usuario"; } }
            public virtual string XML { get { return "XML"; } }
        }

        #endregion
    }
}

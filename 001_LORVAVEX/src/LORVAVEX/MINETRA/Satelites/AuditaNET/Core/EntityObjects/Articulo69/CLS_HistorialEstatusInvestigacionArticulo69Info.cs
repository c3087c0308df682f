using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    /// <summary>
    /// Entidad HistorialEstatusInvesgitacionArticulo69
    /// </summary>
    public class CLS_HistorialEstatusInvestigacionArticulo69Info
    {
        /// <summary>
        /// Propiedad para obtener y asignar el ID de la investigación
        /// </summary>
        public int Id { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el RFC de la investigación
        /// </summary>
        public string RFC { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el estatus de la investigación
        /// </summary>
        public string Estatus { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar los comentarios de la investigación
        /// </summary>
        public string Comentarios { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el tipo de artículo
        /// </summary>
        public string Tipo { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la fecha de modificación del estatus
        /// </summary>
        public DateTime FechaModificacionEstatus { get; set; }

        /// <summary>
        /// Campo para almacenar el tipo del artículo. 1.- AuditaNet, 2.- Zalrevik
        /// </summary>
        public string Origen { get; set; }

        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string RFC = "RFC";
            public const string Estatus = "Estatus";
            public const string Comentarios = "Comentarios";
            public const string Tipo = "Tipo";
            public const string FechaModificacionEstatus = "FechaModificacionEstatus";
            public const string Origen = "Origen";
        }
    }
}

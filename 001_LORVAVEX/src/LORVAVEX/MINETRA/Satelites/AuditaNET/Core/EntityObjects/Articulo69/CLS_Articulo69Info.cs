using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    /// <summary>
    /// Objeto entidad del articulo 69
    /// </summary>
    public class CLS_Articulo69Info
    {
        /// <summary>
        /// Propiedad para obtener y asignar el Id del articulo 69
        /// </summary>
        public int Id { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el RFC del articulo 69
        /// </summary>
        public string RFC { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la razón social del articulo 69
        /// </summary>
        public string RazonSocial { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar si el 69 es un articulo 69 o 69-B
        /// </summary>
        public bool IsArticulo69 { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el tipo de investigación del articulo 69
        /// </summary>
        public string Tipo { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el mensaje del articulo 69
        /// </summary>
        public string Message { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar el tipo de persona del articulo 69
        /// </summary>
        public string Persona { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la fecha inicial del articulo 69
        /// </summary>
        public DateTime FechaInicial { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la fecha de publicación del articulo 69
        /// </summary>
        public DateTime FechaPublicacion { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la fecha de la lista del SAT
        /// </summary>
        public DateTime FechaListaSAT { get; set; }
        /// <summary>
        /// Propiedad para obtener y asignar la fecha de actualización de la lista
        /// </summary>
        public DateTime FechaActualizacionLista { get; set; }

        /// <summary>
        /// Propiedad para obtener y asignar la fecha de validacion de RFC
        /// </summary>
        public DateTime FechaValidacionRFC { get; set; }

        public string EstatusInvestigacion { get; set; }

        /// <summary>
        /// Campo para almacenar el tipo del artículo. 1.- AuditaNet, 2.- Zalrevik
        /// </summary>
        public string Origen { get; set; }

        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string RFC = "RFC";
            public const string RazonSocial = "RazonSocial";
            public const string IsArticulo69 = "IsArticulo69";
            public const string Tipo = "Tipo";
            public const string Message = "Message";
            public const string Persona = "Persona";
            public const string FechaInicial = "FechaInicial";
            public const string FechaPublicacion = "FechaPublicacion";
            public const string FechaListaSAT = "FechaListaSAT";
            public const string FechaActualizacionLista = "FechaActualizacionLista";
            public const string FechaValidacionRFC = "FechaValidacionRFC";
            public const string EstatusInvestigacion = "EstatusInvestigacion";
            public const string Origen = "Origen";
        }

        public enum TypeOrigen
        {
            AuditaNet = 1,
            Zalrevik = 2
        }

    }
}

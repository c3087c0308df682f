/*
 * Defines a data carrier for one taxpayer entry in the 69-B list: its RFC, its name, three groups
 * of text and dates, and how the entry was tracked and validated. A nested class of string
 * constants supplies the column name for each property, so data-access code can read and write
 * rows without literal strings. There is no behavior, and nothing checks that the properties agree
 * with each other.
 */
using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public class CLS_Articulo69BInfo
    {
        public int Id { get; set; }
        public string RFC { get; set; }
        public string RazonSocial { get; set; }
        public bool IsArticulo69 { get; set; }
        public  string Tipo { get; set; }
        public string InfoSATPresunto { get; set; }
        public string InfoDOFPresunto { get; set; }
        public string InfoDesvirtuaron { get; set; }
        public string InfoDefinitivo { get; set; }
        /// <summary>
        /// These dates are non-nullable DateTime, so a date that was never assigned reads as
        /// DateTime.MinValue rather than null; code that checks for a missing date must compare
        /// against that value.
        /// </summary>
        public DateTime FechaSATPresunto { get; set; }
        public DateTime FechaDOFPresunto { get; set; }
        public DateTime FechaSATDesvirtuaron { get; set; }
        public DateTime FechaDOFDesvirtuaron { get; set; }
        public DateTime FechaSATDefinitivo { get; set; }
        public DateTime FechaDOFDefinitivo { get; set; }
        public DateTime FechaListaSAT { get; set; }
        public DateTime FechaActualizacionLista { get; set; }
        public DateTime FechaValidacionRFC { get; set; }
        public string EstatusInvestigacion { get; set; }

        /// <summary>
        /// Campo para almacenar el tipo del artículo. 1.- AuditaNet, 2.- Zalrevik
        /// </summary>
        public string Origen { get; set; }

        /// <summary>
        /// Each constant's name matches a property of the outer class, and its value is the column
        /// that property maps to; renaming a property does not update these.
        /// </summary>
        public class FielNames
        {
            /// <summary>
            /// Id is the only property whose column name differs from the property name: it maps to
            /// NUM_DOC, the same key column used by the other entity classes here.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string RFC = "RFC";
            public const string RazonSocial = "RazonSocial";
            public const string IsArticulo69 = "IsArticulo69";
            public const string Tipo = "Tipo";
            public const string InfoSATPresunto = "InfoSATPresunto";
            public const string InfoDOFPresunto = "InfoDOFPresunto";
            public const string InfoDesvirtuaron = "InfoDesvirtuaron";
            public const string InfoDefinitivo = "InfoDefinitivo";
            public const string FechaSATPresunto = "FechaSATPresunto";
            public const string FechaDOFPresunto = "FechaDOFPresunto";
            public const string FechaSATDesvirtuaron = "FechaSATDesvirtuaron";
            public const string FechaDOFDesvirtuaron = "FechaDOFDesvirtuaron";
            public const string FechaSATDefinitivo = "FechaSATDefinitivo";
            public const string FechaDOFDefinitivo = "FechaDOFDefinitivo";
            public const string FechaListaSAT = "FechaListaSAT";
            public const string FechaActualizacionLista = "FechaActualizacionLista";
            public const string FechaValidacionRFC = "FechaValidacionRFC";
            public const string EstatusInvestigacion = "EstatusInvestigacion";
            public const string Origen = "Origen";
        }
    }
}

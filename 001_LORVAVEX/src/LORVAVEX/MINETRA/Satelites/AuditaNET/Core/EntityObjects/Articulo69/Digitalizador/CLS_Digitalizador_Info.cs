
/*
 * Defines a data carrier for a stored document linked to an RFC: its description, file names, type
 * and size, several numeric ids, notes and a key string. Nested constants give the column name for
 * each property, so data-access code can map rows by name. The class holds no logic, so the ids
 * are not checked against each other.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69.Digitalizador
{
    public class CLS_Digitalizador_Info
    {
        public int Id { get; set; }
        public string Descripcion { get; set; }
        public string FileFullName { get; set; }
        /// <summary>
        /// The size is a string, not a number, so any sort or comparison on it is textual; for
        /// example, "900" sorts after "1000".
        /// </summary>
        public string FileSizeDoc { get; set; }
        public int FileDataId { get; set; }
        public string RFC { get; set; }
        /// <summary>
        /// Unlike the string Tipo fields in the sibling entities, this is a bool, so only two
        /// article kinds can be represented.
        /// </summary>
        public bool TipoArticulo { get; set; }
        public string Observaciones { get; set; }
        public int DocId { get; set; }
        public int BookId { get; set; }
        public string FileName { get; set; }
        public string FileType { get; set; }
        public string Llave { get; set; }

        public class FielNames
        {
            /// <summary>
            /// Only Id maps to a column whose name differs from the property name.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string Descripcion = "Descripcion";
            public const string FileFullName = "FileFullName";
            public const string FileSizeDoc = "FileSizeDoc";
            public const string FileDataId = "FileDataId";
            public const string RFC = "RFC";
            public const string TipoArticulo = "TipoArticulo";
            public const string Observaciones = "Observaciones";
            public const string DocId = "DocId";
            public const string BookId = "BookId";
            public const string FileName = "FileName";
            public const string FileType = "FileType";
            public const string Llave = "Llave";
        }
    }
}

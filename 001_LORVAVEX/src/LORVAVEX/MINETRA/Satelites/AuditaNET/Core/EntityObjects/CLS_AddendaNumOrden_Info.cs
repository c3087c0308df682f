namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    public class CLS_AddendaNumOrden_Info
    {
        public int Id { get; set; }
        public string numOrden { get; set; }
        public string UUID { get; set; }

        /// <summary>
        /// Enumeras la lista de campos de la tabla en la base de datos
        /// </summary>
        public class FieldNames
        {
            // Db Field Names
            public const string Id = "NUM_DOC";
            public const string numOrden = "numOrdenSAT";
            public const string UUID = "UUIDSAT";           
        }
    }
}

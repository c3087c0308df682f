
/*
 * Defines an investigation status record (id, status code and description), with nested constants
 * that map each property to its column name.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public partial class CLS_EstatusInvestigacionInfo
    {
        public int Id { get; set; }
        public string Estatus { get; set; }
        public string Descripcion { get; set; }
        public class FielNames
        {
            public const string Id = "NUM_DOC";
            public const string Estatus = "Estatus";
            public const string Descripcion = "Descripcion";
        }
    }
}

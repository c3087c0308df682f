
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69
{
    public partial class CLS_EstatusInvestigacionInfo
    {
        /// <summary>Columnas de la tabla del libro EstatusInvestigacion como las lee y escribe CLS_EstatusInvestigacionDAL.</summary>
        public static class strTabla
        {
            public const string IdAttribute = "Id";
            public const string PrimaryAttributeName = "EstatusInvestigacion";
            public const string DescripcionAttributename = "Descripcion";
        }
    }
}

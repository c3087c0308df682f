namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.CoreObjs
{
    /// <summary>
    /// Nombres de los libros que las consultas de CLS_gMaestraSAT_DAL resuelven a su tabla con CLS_MAESTRA.GetHeaderTableName.
    /// </summary>
    public static class NAMES
    {
        /// <summary>Libro de los comprobantes de ingresos.</summary>
        public const string INGRESOS = "INGRESOS";
    }
}

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>Nombres de columnas de los libros que se usan en filtros.</summary>
    public static class CLS_Constants
    {
        /// <summary>Columna del código de cliente del libro de comprobantes (TEMPIMPO).</summary>
        public const string COL_COSTUMER_ID = "CodigoClienteProveedor";
    }
}

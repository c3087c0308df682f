namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP
{
    /// <summary>
    /// Columnas del libro de pagos del ERP (CLS_PagosERP_DAL.BookName) que se leen por nombre.
    /// </summary>
    public static class PagosErpFieldNames
    {
        /// <summary>Los errores de validación del pago se guardan en sus comentarios (el libro no tiene otra columna de texto para ellos).</summary>
        public const string CLS_PagosERP_Errors = "Comentarios";
    }
}

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess
{
    /// <summary>
    /// Nombres con que el importador de CFDI registra sus libros en CLS_SATProcess_DAL.BooksList (CreateSatBooks).
    /// </summary>
    public static class BooksNames
    {
        public const string Maestra = "Maestra";
        public const string Comprobante = "Comprobante";
        public static readonly string ComprobanteDET = StringLookup.wk(996459613);
        public const string Bitacora = "BitacoraImportacion";
    }
}

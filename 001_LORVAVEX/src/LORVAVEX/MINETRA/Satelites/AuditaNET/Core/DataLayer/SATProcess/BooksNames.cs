namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess
{
    /// <summary>
    /// Nombres con que el importador de CFDI registra sus libros en CLS_SATProcess_DAL.BooksList (CreateSatBooks).
    /// </summary>
    public static class BooksNames
    {
        public static readonly string Maestra = StringLookup.wk(996495903);
        public static readonly string Comprobante = StringLookup.wk(996428319);
        public static readonly string ComprobanteDET = StringLookup.wk(996459613);
        public static readonly string Bitacora = StringLookup.wk(996459661);
    }
}

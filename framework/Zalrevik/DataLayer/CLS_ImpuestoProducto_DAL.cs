namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso al libro de impuestos por producto (concepto). Cada satélite indica su libro.
    /// </summary>
    public class CLS_ImpuestoProducto_DAL
    {
        #region Propiedades
        public string ConnectionString { get; set; }

        /// <summary>Libro donde se guardan los impuestos de los conceptos.</summary>
        public virtual string BookName
        {
            get { return "ImpuestoProducto"; }
        }
        #endregion
    }
}

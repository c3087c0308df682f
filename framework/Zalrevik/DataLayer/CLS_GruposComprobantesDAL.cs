using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso al libro de comprobantes por grupo.
    /// Cada satélite indica el libro y los nombres de sus campos.
    /// </summary>
    public class CLS_GruposComprobantesDAL
    {
        private CLS_GruposComprobantesInfo.FieldNames _FieldName = new CLS_GruposComprobantesInfo.FieldNames();

        #region Propiedades
        public string ConnectionString { get; set; }

        /// <summary>Libro donde se guardan los registros.</summary>
        public virtual string BookName
        {
            get { return "GruposComprobantes"; }
        }

        /// <summary>Nombres de los campos del libro.</summary>
        public virtual CLS_GruposComprobantesInfo.FieldNames FieldName
        {
            get { return _FieldName; }
        }
        #endregion
    }
}

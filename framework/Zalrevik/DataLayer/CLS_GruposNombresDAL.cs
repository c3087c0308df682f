using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso al libro de nombres de grupos de comprobantes.
    /// Cada satélite indica el libro y los nombres de sus campos.
    /// </summary>
    public class CLS_GruposNombresDAL
    {
        private CLS_GruposNombresInfo.FieldNames _FieldName = new CLS_GruposNombresInfo.FieldNames();

        #region Propiedades
        public string ConnectionString { get; set; }

        /// <summary>Libro donde se guardan los registros.</summary>
        public virtual string BookName
        {
            get { return "GruposNombres"; }
        }

        /// <summary>Nombres de los campos del libro.</summary>
        public virtual CLS_GruposNombresInfo.FieldNames FieldName
        {
            get { return _FieldName; }
        }
        #endregion
    }
}

using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso al libro de recibos de nómina.
    /// Cada satélite indica el libro y los nombres de sus campos.
    /// </summary>
    public class CLS_ReciboDAL
    {
        private CLS_ReciboInfo.FieldNames _FieldName = new CLS_ReciboInfo.FieldNames();

        #region Propiedades
        public string ConnectionString { get; set; }

        /// <summary>Libro donde se guardan los registros.</summary>
        public virtual string BookName
        {
            get { return "gRecibos"; }
        }

        /// <summary>Nombres de los campos del libro.</summary>
        public virtual CLS_ReciboInfo.FieldNames FieldName
        {
            get { return _FieldName; }
        }
        #endregion
    }
}

using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso al libro de tipos de relación entre CFDI.
    /// Cada satélite indica el libro y los nombres de sus campos.
    /// </summary>
    public class CLS_TipoRelacionCFDI_DAL
    {
        private CLS_TipoRelacionCFDI_Info.FieldNames _FieldName = new CLS_TipoRelacionCFDI_Info.FieldNames();

        #region Constructores
        public CLS_TipoRelacionCFDI_DAL()
        {
        }

        public CLS_TipoRelacionCFDI_DAL(string ConnectionString)
        {
            this.ConnectionString = ConnectionString;
        }
        #endregion

        #region Propiedades
        public string ConnectionString { get; set; }

        /// <summary>Libro donde se guardan los registros.</summary>
        public virtual string BookName
        {
            get { return "TipoRelacionCFDI"; }
        }

        /// <summary>Nombres de los campos del libro.</summary>
        public virtual CLS_TipoRelacionCFDI_Info.FieldNames FieldName
        {
            get { return _FieldName; }
        }
        #endregion
    }
}

using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.DataLayer
{
    /// <summary>
    /// Acceso al libro gComprobante (encabezado y detalle de los conceptos). Cada satélite indica sus libros y campos.
    /// </summary>
    public class CLS_gComprobanteDAL
    {
        #region Propiedades
        public string ConnectionString { get; set; }

        public virtual object BookName { get { return "gComprobante"; } }
        public virtual object BookDetailName { get { return "gComprobanteDetalle"; } }
        public virtual CLS_gComprobanteInfo.FieldNames FieldName { get { return new CLS_gComprobanteInfo.FieldNames(); } }
        public virtual CLS_gComprobanteDetalleInfo.FieldNames DetalleFieldName { get { return new CLS_gComprobanteDetalleInfo.FieldNames(); } }
        #endregion

        #region Métodos
        /// <summary>
        /// Script del procedimiento almacenado que pasa un comprobante de gMaestra a gComprobante.
        /// El libro base no tiene procedimiento; el satélite que lo usa lo arma con sus tablas.
        /// </summary>
        public virtual string GetStoredProcedureScript()
        {
            return string.Empty;
        }
        #endregion
    }
}

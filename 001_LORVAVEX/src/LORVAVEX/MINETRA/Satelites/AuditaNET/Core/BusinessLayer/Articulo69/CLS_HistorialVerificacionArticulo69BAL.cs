using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    /// <summary>
    /// Reglas de negocio del historial de verificaciones de la lista del artículo 69 (book HistorialVerificacionArticulo69).
    /// </summary>
    public class CLS_HistorialVerificacionArticulo69BAL
    {
        private CLS_HistorialVerificacionArticulo69DAL historialDAL = new CLS_HistorialVerificacionArticulo69DAL();

        /// <summary>
        /// Guarda la verificación: la inserta si no tiene identificador, si no la actualiza.
        /// </summary>
        public int Save(CLS_HistorialVerificacionArticulo69Info HistorialInfo)
        {
            if (HistorialInfo == null)
            {
                return 0;
            }

            return HistorialInfo.Id > 0 ? historialDAL.Update(HistorialInfo) : historialDAL.Insert(HistorialInfo);
        }
    }
}

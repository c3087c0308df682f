using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.ReferenceData
{
    /// <summary>
    /// Nombres de columnas de los books del proceso de descarga con el SAT que se usan en filtros.
    /// </summary>
    public static class ENUM_Constantes
    {
        /// <summary>Columna del identificador de solicitud del SAT en el book de verificaciones (SATWSVerificacion).</summary>
        public const string COL_NAME_IDSOLICITUD = CLS_VerificacionInfo.FieldNames.IdSolicitud;
    }
}

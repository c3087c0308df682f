using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Reglas de negocio de las verificaciones de solicitudes al SAT (book SATWSVerificacion).
    /// </summary>
    public class CLS_Verificacion_BAL
    {
        private CLS_Verificacion_DAL verificacionDAL = new CLS_Verificacion_DAL();

        public CLS_VerificacionInfo GetEntityObjectByFilter(string Filter)
        {
            return verificacionDAL.GetEntityObjectByFilter(Filter);
        }

        /// <summary>
        /// Guarda la verificación: la inserta si no tiene identificador, si no la actualiza.
        /// </summary>
        public int Save(CLS_VerificacionInfo VerificacionInfo)
        {
            if (VerificacionInfo == null)
            {
                throw new Exception("La verificación no es válida.");
            }

            if (VerificacionInfo.Id <= 0)
            {
                VerificacionInfo.Id = verificacionDAL.Insert(VerificacionInfo);
                return VerificacionInfo.Id;
            }

            return verificacionDAL.Update(VerificacionInfo);
        }
    }
}

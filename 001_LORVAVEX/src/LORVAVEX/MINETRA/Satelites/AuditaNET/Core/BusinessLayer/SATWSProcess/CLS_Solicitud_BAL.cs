using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Reglas de negocio de las solicitudes de descarga masiva al SAT (book SATWSSolicitud).
    /// </summary>
    public class CLS_Solicitud_BAL
    {
        private CLS_Solicitud_DAL solicitudDAL = new CLS_Solicitud_DAL();

        public CLS_SolicitudInfo GetEntityObject(int Id, string ConnectionString)
        {
            return solicitudDAL.GetEntityObject(Id, ConnectionString);
        }

        public List<CLS_SolicitudInfo> GetEntityObjectByEstatus(int[] Estatus)
        {
            return solicitudDAL.GetEntityObjectByEstatus(Estatus);
        }

        /// <summary>
        /// Guarda la solicitud: la inserta si no tiene identificador, si no la actualiza.
        /// </summary>
        public int Save(CLS_SolicitudInfo SolicitudInfo)
        {
            if (SolicitudInfo == null)
            {
                throw new Exception("La solicitud no es válida.");
            }

            if (SolicitudInfo.Id <= 0)
            {
                SolicitudInfo.Id = solicitudDAL.Insert(SolicitudInfo);
                return SolicitudInfo.Id;
            }

            return solicitudDAL.Update(SolicitudInfo);
        }

        public void RemovePriority(int Id)
        {
            solicitudDAL.RemovePriority(Id);
        }
    }
}

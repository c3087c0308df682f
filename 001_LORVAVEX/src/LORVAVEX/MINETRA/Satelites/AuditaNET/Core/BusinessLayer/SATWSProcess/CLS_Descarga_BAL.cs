using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.PROCNASA.DataAccess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Reglas de negocio de los paquetes descargados del SAT (book LOC_REC_SAT, a través de DownloadRepository).
    /// </summary>
    public class CLS_Descarga_BAL
    {
        private DownloadRepository descargaDAL = new DownloadRepository();

        /// <summary>
        /// Guarda la descarga: la inserta si no tiene identificador, si no la actualiza.
        /// </summary>
        public int Save(CLS_DescargaInfo DescargaInfo)
        {
            if (DescargaInfo == null)
            {
                throw new Exception("La descarga no es válida.");
            }

            if (DescargaInfo.Id <= 0)
            {
                DescargaInfo.Id = descargaDAL.InsertDownload(DescargaInfo);
                return DescargaInfo.Id;
            }

            return descargaDAL.UpdateDownload(DescargaInfo);
        }

        public List<CLS_DescargaInfo> GetEntityObjectByFilter(string Filter)
        {
            List<CLS_DescargaInfo> descargas = new List<CLS_DescargaInfo>();
            string headerTableName = descargaDAL.Master.GetHeaderTableName("LOC_REC_SAT");

            if (string.IsNullOrEmpty(headerTableName))
            {
                throw new Exception(string.Format("No se encontró la estructura de la tabla {0}", "LOC_REC_SAT"));
            }

            DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE {1}", headerTableName, Filter), descargaDAL.GetConnectionString());
            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    descargas.Add(descargaDAL.MapDownload(row));
                }
            }

            return descargas;
        }
    }
}

using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATVA
{
    /// <summary>
    /// Reglas de negocio del registro diario de CFDI del SAT (book SAT_CFDI_Diario).
    /// </summary>
    public class CLS_SatCfdiDiario_BAL
    {
        private CLS_SatCfdiDiario_DAL satCfdiDiarioDAL = new CLS_SatCfdiDiario_DAL();

        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            return satCfdiDiarioDAL.GetEntityObjectByRank(InitialDate, FinalDate);
        }

        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRankMultiEmpresa(DateTime InitialDate, DateTime FinalDate, string ConeccionSucursales)
        {
            return satCfdiDiarioDAL.GetEntityObjectByRankMultiEmpresa(InitialDate, FinalDate, ConeccionSucursales);
        }
    }
}

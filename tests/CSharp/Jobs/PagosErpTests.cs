// ERP payment reconciliation: CLS_PagosERP_DAL.ConciliarPagos runs the reconciliation of CLS_PagoConciliado_DAL,
// whose steps reach the callback; with no SQL Server here the stored procedure's call is where it stops.
using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.PROCNASA.BusinessLayer;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class PagosErpTests
    {
        [Fact]
        public void ConciliarPagosRunsTheReconciliationUpToItsStoredProcedure()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            var steps = new List<string>();
            var callBack = new CLS_BackgroundCallBack();
            callBack.GralCallBack += (sender, e) => steps.Add(e.Response.StepCustom);

            var error = Assert.Throws<Exception>(() => new CLS_PagosERP_DAL { CallBack = callBack }.ConciliarPagos());

            Assert.Equal(new[] { "Iniciando el proceso de conciliación...", "Verificar Datos Pagos SAT", "Conciliar Base de datos DATASET" }, steps);
            Assert.StartsWith("Hubo problemas al conciliar los pagos: Ocurrió un error al intentar conciliar pagos", error.Message);
        }
    }
}

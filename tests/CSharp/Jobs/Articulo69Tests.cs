// The Article 69 / 69-B check of suppliers against the list stand-in (Data/Articulo69.txt), through CLS_Articulo69BAL.
// The columns of its table are named by hidden strings: the test names them with the same StringLookup keys.
using System;
using System.Data;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class Articulo69Tests
    {
        [Fact]
        public void MarksOnlyTheSuppliersInTheArticle69BList()
        {
            JobsEnvironment.StartStandIns();
            var domain = JobsEnvironment.CreateConfiguredDomain();
            try
            {
                domain.DoCallBack(Validate);
                Assert.Equal("BBB010101BBB=True;CCC010101CCC=False;DDD010101DDD=True", (string)domain.GetData("Resultado"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static void Validate()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            var proveedores = new DataTable();
            proveedores.Columns.Add(StringLookup.wk(996434692), typeof(string));
            proveedores.Columns.Add(StringLookup.wk(996437246), typeof(bool));
            foreach (var rfc in new[] { "BBB010101BBB", "CCC010101CCC", "DDD010101DDD" })
                proveedores.Rows.Add(rfc, DBNull.Value);

            new CLS_Articulo69BAL().ValidateArticulo69B(proveedores);

            AppDomain.CurrentDomain.SetData("Resultado", string.Join(";", proveedores.Rows.Cast<DataRow>().Select(r => r[0] + "=" + r[1])));
        }
    }
}

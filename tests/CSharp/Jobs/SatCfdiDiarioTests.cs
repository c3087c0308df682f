// The SAT daily summary: the received CFDI of the base are counted as entries (DEMOPYME licences) or as downloaded from the SAT.
using Source.CORE.AuditaNET.Core.DataAccess.Properties;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class SatCfdiDiarioTests
    {
        [Fact]
        public void EntriesCountOnlyTheReceivedIncomeCfdi()
        {
            var args = new[] { "2024", "3", "31", "AAA010101AAA" };
            var entradas = string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIOMES, args);
            var descargados = string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_WS, args);

            Assert.Contains("TipoComprobanteSAT IN ('i', 'ingreso')", entradas);
            Assert.DoesNotContain("TipoComprobanteSAT", descargados);
            Assert.Contains("TipoComprobanteSAT IN ('i', 'ingreso')", string.Format(CLS_INFO.BY_CONSULTA_RESUMEN_CFDI_FACTURA_RECIBIDAS_ENTRADAS_ANIO, "2024", "AAA010101AAA"));
        }
    }
}

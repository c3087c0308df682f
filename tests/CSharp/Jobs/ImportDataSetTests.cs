// The import job's data set: ImportDataSetFromXMLsBySAT builds it (CLS_SchemaTables) from the CFDI XML files of a group.
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class ImportDataSetTests
    {
        private static IEnumerable<object> Column(DataTable table, string column)
        {
            return table.Rows.Cast<DataRow>().Select(r => r[column]);
        }

        [Fact]
        public void BuildsTheRowsOfEachCfdiLinkedToItAndLeavesOutTheUnstamped()
        {
            var data = JobsEnvironment.DataFolder;
            var files = new List<string> { Path.Combine(data, "Sat", "F1.xml"), Path.Combine(data, "SinTimbre.xml"), Path.Combine(data, "Sat", "F2.xml") };

            var ds = CLS_ImportarCFDISATv2.GetDataSetFromXMLs(files, "prueba");

            var maestra = ds.Tables["gMaestra"];
            Assert.Equal(new object[] { 1m, 2m }, Column(maestra, "Numero"));
            Assert.Equal("6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01", maestra.Rows[0]["UUID"]);
            Assert.Equal("CCC010101CCC", maestra.Rows[1]["RFCemisor"]);
            Assert.Equal(580.0, maestra.Rows[1]["Total"]);
            Assert.Equal(16.0, maestra.Rows[0]["TotalTransferidoIVA"]);            // the CFDI's taxes, not its concepts' again

            var detalle = ds.Tables["gComprobanteDET"];
            Assert.Equal(new object[] { 1m, 2m, 3m }, Column(detalle, "DET_Numero"));
            Assert.Equal(new object[] { 1m, 1m, 2m }, Column(detalle, "Numero"));
            Assert.Equal(new object[] { 1, 1, 2 }, Column(detalle, "Importacion"));

            var traslados = ds.Tables["ImpuestosTraslados"];
            Assert.Equal(new object[] { "IVA" }, Column(traslados, "Impuesto"));
            Assert.Equal(100.0, traslados.Rows[0]["BaseEfectivo"]);

            Assert.Equal(new object[] { "SinTimbre.xml" }, Column(ds.Tables["FailImport"], "Folio"));
            Assert.Equal(new object[] { "101", "7" }, Column(ds.Tables["ResumenImport"], "Folio"));
        }
    }
}

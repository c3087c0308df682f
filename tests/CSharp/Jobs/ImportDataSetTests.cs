// The import job's data set: ImportDataSetFromXMLsBySAT builds it from the CFDI XML files with the fields configured per book.
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class ImportDataSetTests
    {
        private static CLS_FieldsImportDetail_Info Field(string origen, string destino, string tipo, string parametro = "")
        {
            return new CLS_FieldsImportDetail_Info { CampoOrigen = origen, CampoDestino = destino, TipoCampo = tipo, Parametro = parametro };
        }

        private static List<CLS_FieldsImport_Info> Books()
        {
            return new List<CLS_FieldsImport_Info>
            {
                new CLS_FieldsImport_Info { BookOrigen = "MAESTRA", Detalle = new List<CLS_FieldsImportDetail_Info>
                {
                    Field("#UUID", "UUID", "TEXT"), Field("cfdi:Emisor/@Rfc", "RFCEmisor", "TEXT"),
                    Field("@Total", "Total", "DECIMAL"), Field("@Fecha", "Fecha", "DATETIME")
                } },
                new CLS_FieldsImport_Info { BookOrigen = "CONCEPTOS", Detalle = new List<CLS_FieldsImportDetail_Info>
                {
                    Field("#ID", "IdMaestra", "INT", "cfdi:Conceptos/cfdi:Concepto"), Field("@Descripcion", "Descripcion", "TEXT"), Field("@Importe", "Importe", "DECIMAL")
                } }
            };
        }

        [Fact]
        public void BuildsOneRowPerCfdiAndPerConceptLinkedToItsCfdi()
        {
            var data = JobsEnvironment.DataFolder;
            var files = new List<string> { Path.Combine(data, "Sat", "F1.xml"), Path.Combine(data, "SinTimbre.xml"), Path.Combine(data, "Sat", "F2.xml") };
            var resumen = new DataTable();
            resumen.Columns.Add(CLS_ImportarCFDISATv2.ColumnaUUID);
            resumen.Columns.Add(CLS_ImportarCFDISATv2.ColumnaArchivo);
            resumen.Columns.Add(CLS_ImportarCFDISATv2.ColumnaResultado);

            var ds = CLS_ImportarCFDISATv2.GetDataSetFromXMLs(Books(), files, "ID", resumen);

            var maestra = ds.Tables["MAESTRA"];
            Assert.Equal(new[] { 1, 2 }, maestra.Rows.Cast<DataRow>().Select(r => (int)r["ID"]));
            Assert.Equal("6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01", maestra.Rows[0]["UUID"]);
            Assert.Equal("CCC010101CCC", maestra.Rows[1]["RFCEmisor"]);          // CFDI 3.3: "cfdi" is the document's own namespace
            Assert.Equal(580.00m, maestra.Rows[1]["Total"]);

            var conceptos = ds.Tables["CONCEPTOS"];
            Assert.Equal(new[] { 1, 2, 3 }, conceptos.Rows.Cast<DataRow>().Select(r => (int)r["ID"]));
            Assert.Equal(new[] { 1, 1, 2 }, conceptos.Rows.Cast<DataRow>().Select(r => (int)r["IdMaestra"]));
            Assert.Equal(60.00m, conceptos.Rows[0]["Importe"]);

            var fallido = resumen.Select(CLS_ImportarCFDISATv2.ColumnaArchivo + " = 'SinTimbre.xml'").Single();
            Assert.NotEqual(CLS_ImportarCFDISATv2.ResultadoImportado, fallido[CLS_ImportarCFDISATv2.ColumnaResultado]);
            Assert.Equal(2, resumen.Select(CLS_ImportarCFDISATv2.ColumnaResultado + " = '" + CLS_ImportarCFDISATv2.ResultadoImportado + "'").Length);
        }
    }
}

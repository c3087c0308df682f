// The import job's data set: ImportDataSetFromXMLsBySAT builds it (CLS_SchemaTables) from the CFDI XML files of a group;
// and the importers' 3.3 branch, chosen by the version GetVersionComprobante answers, reading the master, the payments and the carta porte complement from the CFDI.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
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

        [Fact]
        public void ReadsA33CfdiThroughThe33Branch()
        {
            var domain = JobsEnvironment.CreateConfiguredDomain();
            try
            {
                domain.DoCallBack(Read33);
                Assert.Equal("3.3|CCC010101CCC|580|2024-03-15", (string)domain.GetData("Maestra"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static void Read33()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            GLOBAL.gUsuario = new LORVAVEX.PROCNASA.Classes.CLS_USUARIO { Login = "prueba" };
            string file = Path.Combine((string)AppDomain.CurrentDomain.GetData("DataFolder"), "Sat", "F2.xml");
            var ioXml = new CLS_IoXML_BAL { GralConfig = new CLS_GeneralConfig_Info(), AgrupacionesList = new List<CLS_AgrupacionesInfo>() };
            ioXml.IsValid(file);
            string version = new CLS_gMaestraSAT_BAL().GetVersionComprobante(File.ReadAllText(file));
            CLS_gMaestraInfo maestra = ioXml.GetXMLInfo3_3(new CLS_gMaestraInfo(), LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(file), new CLS_BitacoraInfo());
            AppDomain.CurrentDomain.SetData("Maestra", string.Join("|", version, maestra.RFCEmisor, maestra.Total, maestra.FechaFacturacion.ToString("yyyy-MM-dd")));
        }

        [Fact]
        public void ReadsThePaymentsOfA33PaymentComplement()
        {
            var domain = JobsEnvironment.CreateConfiguredDomain();
            try
            {
                domain.DoCallBack(ReadPagos);
                Assert.Equal("2024-04-09T12:00:00|580.00|778|6f1c2a34-1b2c-4d5e-8f90-0a1b2c3d4e02=580.00", (string)domain.GetData("Pagos"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static void ReadPagos()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            GLOBAL.gUsuario = new LORVAVEX.PROCNASA.Classes.CLS_USUARIO { Login = "prueba" };
            string file = Path.Combine((string)AppDomain.CurrentDomain.GetData("DataFolder"), "Pagos", "P1.xml");
            var ioXml = new CLS_IoXML_BAL { GralConfig = new CLS_GeneralConfig_Info(), AgrupacionesList = new List<CLS_AgrupacionesInfo>() };
            ioXml.IsValid(file);
            ioXml.GetXMLInfo3_3(new CLS_gMaestraInfo(), LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(file), new CLS_BitacoraInfo());
            AppDomain.CurrentDomain.SetData("Pagos", string.Join(";", ioXml.GetPagos().Select(p => string.Join("|", p.FechaPago, p.Monto, p.NumOperacion,
                string.Join(",", p.Documentos.Select(d => d.IdDocumento + "=" + d.ImpPagado))))));
        }

        [Fact]
        public void ReadsTheCartaPorteComplementOfA33Cfdi()
        {
            var domain = JobsEnvironment.CreateConfiguredDomain();
            try
            {
                domain.DoCallBack(ReadCartaPorte);
                Assert.Equal("1.0|7318150100", (string)domain.GetData("CartaPorte"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static void ReadCartaPorte()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            GLOBAL.gUsuario = new LORVAVEX.PROCNASA.Classes.CLS_USUARIO { Login = "prueba" };
            string file = Path.Combine(Path.GetTempPath(), "CartaPorte10_" + Guid.NewGuid().ToString("N") + ".xml");
            File.WriteAllText(file,
                "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
                "<cfdi:Comprobante xmlns:cfdi=\"http://www.sat.gob.mx/cfd/3\" xmlns:cartaporte10=\"http://www.sat.gob.mx/CartaPorte\" xmlns:tfd=\"http://www.sat.gob.mx/TimbreFiscalDigital\" Version=\"3.3\" Serie=\"T\" Folio=\"3\" Fecha=\"2024-05-02T09:00:00\" SubTotal=\"0\" Moneda=\"XXX\" Total=\"0\" TipoDeComprobante=\"T\" LugarExpedicion=\"06000\">" +
                "<cfdi:Emisor Rfc=\"CCC010101CCC\" Nombre=\"PROVEEDOR DOS\" RegimenFiscal=\"601\"/>" +
                "<cfdi:Receptor Rfc=\"AAA010101AAA\" Nombre=\"PRUEBA\" UsoCFDI=\"P01\"/>" +
                "<cfdi:Conceptos><cfdi:Concepto ClaveProdServ=\"31161500\" Cantidad=\"1\" ClaveUnidad=\"H87\" Descripcion=\"Tornillos\" ValorUnitario=\"0\" Importe=\"0\"/></cfdi:Conceptos>" +
                "<cfdi:Complemento>" +
                "<cartaporte10:CartaPorte Version=\"1.0\" TranspInternac=\"No\">" +
                "<cartaporte10:Mercancias NumTotalMercancias=\"1\"><cartaporte10:Mercancia BienesTransp=\"31161500\" Descripcion=\"Tornillos\" Cantidad=\"1\" ClaveUnidad=\"H87\" FraccionArancelaria=\"7318150100\"/></cartaporte10:Mercancias>" +
                "</cartaporte10:CartaPorte>" +
                "<tfd:TimbreFiscalDigital Version=\"1.1\" UUID=\"6f1c2a34-1b2c-4d5e-8f90-0a1b2c3d4e06\" FechaTimbrado=\"2024-05-02T09:01:00\"/>" +
                "</cfdi:Complemento></cfdi:Comprobante>");
            try
            {
                var ioXml = new CLS_IoXML_BAL { GralConfig = new CLS_GeneralConfig_Info(), AgrupacionesList = new List<CLS_AgrupacionesInfo>() };
                ioXml.IsValid(file);
                ioXml.GetXMLInfo3_3(new CLS_gMaestraInfo(), LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(file), new CLS_BitacoraInfo());
                AppDomain.CurrentDomain.SetData("CartaPorte", string.Join(";", ioXml.GetComercioExteriorList().Select(c => c.Version + "|" +
                    string.Join(",", c.Mercancias.Select(m => m.FraccionArancelaria)))));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}

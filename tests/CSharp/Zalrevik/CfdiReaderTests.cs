using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects;
using Xunit;
using cfdv32 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;
using cfdv33 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

namespace AuditaNET.Tests.Zalrevik
{
    /// <summary>
    /// Lectura de CFDI 3.2 y 3.3 con los modelos de Zalrevik, en los campos que lee el importador de AuditaNET.
    /// </summary>
    public class CfdiReaderTests
    {
        /// <summary>Archivo de datos junto a esta fuente (o, si la ruta de compilación no existe, bajo la carpeta de las pruebas).</summary>
        private static string Data(string name, [CallerFilePath] string source = "")
        {
            string dir = Path.Combine(Path.GetDirectoryName(source), "Data");
            for (string up = System.AppDomain.CurrentDomain.BaseDirectory; !Directory.Exists(dir) && up != null; up = Path.GetDirectoryName(up))
            {
                dir = Path.Combine(up, "Zalrevik", "Data");
            }
            return Path.Combine(dir, name);
        }

        [Fact]
        public void IoXML_BuildsgComprobanteFromCfdi33WithStampAndConceptTaxes()
        {
            CLS_IoXMLBAL io = new CLS_IoXMLBAL();
            CLS_gComprobanteInfo info = io.CreategComprobanteObject3_3(null, cfdv33.Comprobante.LoadFromFile(Data("cfdi33.xml")), Data("cfdi33.xml"));

            Assert.Equal("ABCDEF01-2345-4678-9ABC-DEF012345678", info.UUID);
            Assert.Equal("11111111-2222-3333-4444-555555555555,66666666-7777-8888-9999-000000000000", info.CfdiRelacionadoUUID);
            Assert.Equal(224.0, info.Iva);
            CLS_gComprobanteDetalleInfo detalle = info.Detalle.Single();
            Assert.Equal(224.00m, detalle.Tras_Iva);
            Assert.Equal("001", detalle.Ret_Impuesto);
            Assert.Equal(2, detalle.Impuesto.Count);
        }

        [Fact]
        public void IoXML_ValidatesCfdiAndRejectsOtherXml()
        {
            CLS_IoXMLBAL io = new CLS_IoXMLBAL();
            string other = Path.GetTempFileName();
            File.WriteAllText(other, "<Pedido numero=\"1\"><Linea/></Pedido>");

            Assert.True(io.IsValid(Data("cfdi32.xml")));
            Assert.True(io.ActualDataSet.Tables.Contains("TimbreFiscalDigital"));
            Assert.False(io.ActualDataSet.Tables.Contains("ImpuestosLocales"));
            Assert.False(io.IsValid(other));
            File.Delete(other);
        }

        [Fact]
        public void IoXML_TakesISHFromLocalTaxesAndRemovesAddenda()
        {
            CLS_IoXMLBAL io = new CLS_IoXMLBAL();
            CLS_gMaestraInfo maestra = new CLS_gMaestraInfo();
            io.SetImpuestoISH(ref maestra, cfdv32.Comprobante.LoadFromFile(Data("cfdi32.xml")));
            CLS_ComprobanteInfo comprobante = new CLS_ComprobanteInfo { CFDXML = Data("cfdi32.xml") };
            new CLS_AddendaBAL().RemoveAddendaNode(comprobante);

            Assert.Equal(2.0, maestra.ISHPorcentaje);
            Assert.Equal(19.0, maestra.ISHImporte);
            Assert.DoesNotContain("Addenda", comprobante.CFDXML);
            Assert.Contains("TimbreFiscalDigital", comprobante.CFDXML);
        }
    }
}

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
        public void Cfdi32_ReadsHeaderPartiesConceptsTaxesAndComplements()
        {
            cfdv32.Comprobante c = cfdv32.Comprobante.LoadFromFile(Data("cfdi32.xml"));

            Assert.Equal("3.2", c.version);
            Assert.Equal("A", c.serie);
            Assert.Equal("1021", c.folio);
            Assert.Equal(cfdv32.ComprobanteTipoDeComprobante.ingreso, c.tipoDeComprobante);
            Assert.Equal(1000.00m, c.subTotal);
            Assert.Equal(50.00m, c.descuento);
            Assert.Equal(1102.00m, c.total);
            Assert.Equal("1", c.TipoCambio);
            Assert.Equal("03", c.metodoDePago);
            Assert.Equal("AAA010101AAA", c.Emisor.rfc);
            Assert.Equal("64000", c.Emisor.DomicilioFiscal.codigoPostal);
            Assert.Equal("Cliente Ejemplo", c.Receptor.nombre);
            Assert.Equal("Reforma", c.Receptor.Domicilio.calle);
            Assert.Equal(2, c.Conceptos.Count);
            Assert.Equal(2m, c.Conceptos[0].cantidad);
            Assert.Equal("HAB-01", c.Conceptos[0].noIdentificacion);
            Assert.Equal(cfdv32.ComprobanteImpuestosTrasladoImpuesto.IVA, c.Impuestos.Traslados.Single().impuesto);
            Assert.Equal(152.00m, c.Impuestos.Traslados[0].importe);
            Assert.Empty(c.Impuestos.Retenciones);
            Assert.Equal(new[] { "ImpuestosLocales", "TimbreFiscalDigital" }, c.Complemento.Any.Select(e => e.LocalName));
        }

        [Fact]
        public void Cfdi33_ReadsHeaderRelatedPartiesAndConceptTaxes()
        {
            cfdv33.Comprobante c = cfdv33.Comprobante.Deserialize(File.ReadAllText(Data("cfdi33.xml")));

            Assert.Equal("F", c.Serie);
            Assert.Equal("2045", c.Folio);
            Assert.Equal("03", c.FormaPago);
            Assert.Equal("PPD", c.MetodoPago);
            Assert.Equal("USD", c.Moneda);
            Assert.Equal(19.25m, c.TipoCambio);
            Assert.Equal(1594.00m, c.Total);
            Assert.Equal("04", c.CfdiRelacionados.TipoRelacion);
            Assert.Equal(2, c.CfdiRelacionados.CfdiRelacionado.Count);
            Assert.Equal("Proveedora Ejemplo SA de CV", c.Emisor.Nombre);
            Assert.Equal("G03", c.Receptor.UsoCFDI);
            cfdv33.ComprobanteConcepto concepto = c.Conceptos.Single();
            Assert.Equal("LAP-15", concepto.NoIdentificacion);
            Assert.Equal("H87", concepto.ClaveUnidad);
            Assert.Equal(0.16m, concepto.Impuestos.Traslados.Single().TasaOCuota);
            Assert.Equal(140.00m, concepto.Impuestos.Retenciones.Single().Importe);
            Assert.Equal("002", c.Impuestos.Traslados.Single().Impuesto);
            Assert.Equal("TimbreFiscalDigital", c.Complemento.Any.Single().LocalName);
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

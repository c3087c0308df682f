using System.Data;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization;
using System.Xml;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using Xunit;

namespace AuditaNET.Tests.Core
{
    /// <summary>Real CFDI XML read into the CFDI entity classes, and the payroll import built from them.</summary>
    public class CfdiEntitiesTests
    {
        private static string DataPath(string name, [CallerFilePath] string source = "")
        {
            return Path.Combine(Path.GetDirectoryName(source), "Data", name);
        }

        private static T Read<T>(string name)
        {
            using (var reader = XmlReader.Create(DataPath(name)))
            {
                return (T)new XmlSerializer(typeof(T)).Deserialize(reader);
            }
        }

        [Fact]
        public void Cfdi33PayrollBuildsTheNomina12Entity()
        {
            var comprobante = Read<CFDlibSerializer.Entities.Cfd33.Comprobante>("cfdi33_nomina12.xml");
            Assert.Equal(10399.50m, comprobante.Total);
            Assert.Equal("XOJI740919U48", comprobante.Receptor.Rfc);
            Assert.Equal(2, comprobante.Complemento.Any.Count);

            // The import reads the payroll node as a DataSet and the emitter/receiver from the complement.
            XmlElement nominaNode = comprobante.Complemento.Any.First(e => e.LocalName == "Nomina");
            var ds = new DataSet();
            ds.ReadXml(new XmlNodeReader(nominaNode));
            var loader = (CLS_LoaderDataSet)FormatterServices.GetUninitializedObject(typeof(CLS_LoaderDataSet));

            var nomina = loader.CreateNomina12Object3_3(ds, comprobante);

            Assert.Equal("O", nomina.TipoNomina);
            Assert.Equal(12500.00m, nomina.TotalPercepciones);
            Assert.Equal(2100.50m, nomina.TotalDeducciones);
            Assert.Equal("B5510768108", nomina.Emisor.RegistroPatronal);
            Assert.Equal("0042", nomina.Receptor.NumEmpleado);
        }

        [Fact]
        public void Cfdi40ReadsRelationsTaxesAndStamp()
        {
            var comprobante = Read<CFDlibSerializer.Entities.Cfd40.Comprobante>("cfdi40.xml");
            Assert.Equal("4.0", comprobante.Version);
            Assert.Equal("601", comprobante.Receptor.RegimenFiscalReceptor);
            Assert.Equal(2023, comprobante.InformacionGlobal.Año);
            Assert.Equal("04", comprobante.CfdiRelacionados[0].TipoRelacion);
            Assert.Equal("A1B2C3D4-E5F6-4A7B-8C9D-0E1F2A3B4C5D", comprobante.CfdiRelacionados[0].CfdiRelacionado[0].UUID);
            var traslado = comprobante.Conceptos[0].Impuestos.Traslados[0];
            Assert.Equal(0.16m, traslado.TasaOCuota);
            Assert.Equal(160.00m, traslado.Importe);
            Assert.Equal(160.00m, comprobante.Impuestos.TotalImpuestosTrasladados);
            Assert.Single(comprobante.Complemento.Any);
            Assert.Equal("0B1C2D3E-4F5A-4B6C-8D7E-9F0A1B2C3D4E", comprobante.Complemento.Any[0].GetAttribute("UUID"));
        }
    }
}

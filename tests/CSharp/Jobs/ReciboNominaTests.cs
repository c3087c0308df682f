// The import job's payroll receipts: CLS_ReciboSAT_BAL reads the payroll complement 1.2 of a CFDI into the rows of
// book gRecibosSAT (one per perception, deduction, other payment and disability) and into CFDLib's entities, as the import
// loader (CLS_LoaderDataSet) reads that of a 4.0 CFDI.
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Xml;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using Xunit;
using cfdv3_2 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_2;

namespace AuditaNET.Tests.Jobs
{
    public class ReciboNominaTests
    {
        private const string Uuid = "9A1B2C3D-0000-4000-8000-00000000A012";

        private static string File12 => Path.Combine(JobsEnvironment.DataFolder, "Nomina", "N12.xml");

        // As the importers do: the 3.3 receipt copied into a 3.2 comprobante, with its Complemento nodes.
        private static cfdv3_2.Comprobante Receipt()
        {
            var xml = new XmlDocument();
            xml.Load(File12);
            var ns = new XmlNamespaceManager(xml.NameTable);
            ns.AddNamespace("cfdi", "http://www.sat.gob.mx/cfd/3");
            var comprobante = new cfdv3_2.Comprobante
            {
                serie = "N", folio = "15", Moneda = "MXN", metodoDePago = "PUE", subTotal = 5200m, total = 4500m,
                Receptor = new cfdv3_2.ComprobanteReceptor { rfc = "PEPJ800101AB1", nombre = "Juan Perez Perez" },
                Complemento = new cfdv3_2.ComprobanteComplemento(),
                Conceptos = new List<cfdv3_2.ComprobanteConcepto> { new cfdv3_2.ComprobanteConcepto { descripcion = "Pago de nómina" } },
            };
            comprobante.Complemento.Any.AddRange(xml.SelectSingleNode("/cfdi:Comprobante/cfdi:Complemento", ns).ChildNodes.OfType<XmlElement>());
            return comprobante;
        }

        [Fact]
        public void OneRowPerLineOfTheReceiptWithTheReceiptDataOnEach()
        {
            var tables = CLS_ReciboSAT_BAL.GetNominaTables(File12, Receipt(), Uuid, CLS_ReciboSAT_BAL.Nomina12Namespace);

            var table = Assert.Single(tables);
            Assert.Equal(new[] { "Percepcion", "Percepcion", "Deduccion", "Deduccion", "OtroPago", "Incapacidad" },
                table.Rows.Cast<DataRow>().Select(r => (string)r["TipoMovimientoSAT"]));
            var first = table.Rows[0];
            Assert.Equal(Uuid.Replace("-", ""), first["ClaveNominaSAT"]);
            Assert.Equal(new System.DateTime(2021, 3, 15), first["FechaPagoSAT"]);
            Assert.Equal("04", first["PeriodicidadPagoSAT"]);
            Assert.Equal(4500m, first["TotalSAT"]);
            Assert.Equal(5200m, first["SubtotalSAT"]);
            Assert.Equal("0042", table.Rows[5]["NumEmpleadoSAT"]);
            Assert.Equal("012180001234567891", first["CLABESAT"]);
            Assert.Equal("BBB010101BBB", first["SubRFCLaboraSAT"]);
            Assert.Equal("N15", first["Series_FoliosSAT"]);
            Assert.Equal(400m, table.Rows[1]["ImportePagadoHorasExtraSAT"]);
            Assert.Equal(600m, table.Rows[2]["DeduccionImporteSAT"]);
            Assert.Equal(250m, table.Rows[4]["OtroPagoSubsidioCausadoSAT"]);
            Assert.Equal("02", table.Rows[5]["TipoIncapacidadSAT"]);
        }

        [Fact]
        public void ReadsThePayrollComplementOfTheComprobante()
        {
            var ds = new DataSet();
            ds.ReadXml(File12);

            var nominas = new CLS_ReciboSAT_BAL().CreateNomina12Object3_3_List(ds, Receipt());

            var nomina = Assert.Single(nominas);
            Assert.Equal("1.2", nomina.Version);
            Assert.Equal(700m, nomina.TotalDeducciones);
        }

        // The receptor's address is optional and the receipt above has none: the payroll row of the import is still built.
        [Fact]
        public void BuildsTheReceiptRowOfAReceptorWithoutAddress()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            var ds = new DataSet();
            ds.ReadXml(File12);
            var nomina12 = new CLS_ReciboSAT_BAL().CreateNomina12Object3_3_List(ds, Receipt()).Single();
            var nomina11 = new CFDLib.Entities.NominaEntity { Version = "1.1", NumEmpleado = "0042" };

            DataRow row12 = new CLS_ReciboSAT_DAL().FillRecibo12SAT(nomina12, Receipt(), Uuid).Rows[0];
            DataRow row11 = new CLS_ReciboSAT_DAL().FillRecibo11SAT(nomina11, Receipt(), Uuid).Rows[0];

            foreach (DataRow row in new[] { row12, row11 })
            {
                Assert.Equal("PEPJ800101AB1", row["ReceptorRfc"]);
                Assert.Equal(string.Empty, row["ReceptorCalle"]);
                Assert.True(row.IsNull("ReceptorCodigoPostal"));
            }
        }

        // The import loader's payroll entity of a 4.0 CFDI (CLS_LoaderDataSet, built without its data sets, which it does not read):
        // the overtime keeps its hours and its days.
        [Fact]
        public void TheLoaderKeepsTheOvertimeHoursAndDaysOfA40Receipt()
        {
            var xml = new XmlDocument();
            xml.Load(File12);
            var ds = new DataSet();
            ds.ReadXml(File12);
            var comprobante = new CFDlibSerializer.Entities.Cfd40.Comprobante
            {
                Complemento = new CFDlibSerializer.Entities.Cfd40.ComprobanteComplemento { Any = xml.GetElementsByTagName("nomina12:Nomina").OfType<XmlElement>().ToArray() }
            };
            var loader = FormatterServices.GetUninitializedObject(typeof(CLS_LoaderDataSet));

            var nomina = (CFDLib.Entities.Complementos.Nomina12.NominaEntity)typeof(CLS_LoaderDataSet)
                .GetMethod("BuildPayrollEntity", BindingFlags.NonPublic | BindingFlags.Instance, null, new[] { typeof(DataSet), comprobante.GetType() }, null)
                .Invoke(loader, new object[] { ds, comprobante });

            var horas = Assert.Single(nomina.Percepciones.Percepciones[1].HorasExtra);
            Assert.Equal(4, horas.HorasExtra);
            Assert.Equal(2, horas.Dias);
        }
    }
}

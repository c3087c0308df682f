using System.IO;
using System.Runtime.CompilerServices;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using Xunit;
using cfdv33 = LORVAVEX.MINETRA.Satelites.Zalrevik.Core.EntityObjects.cfdv3_3;

namespace AuditaNET.Tests.Zalrevik
{
    /// <summary>
    /// El empleado que la importación de catálogos toma del recibo de nómina (CLS_UtilImport.FillRowEmployeeFrom33):
    /// el complemento nomina12 que trae el Complemento del CFDI, y ninguno si el CFDI no es de nómina.
    /// </summary>
    public class ReciboNominaTests
    {
        private static cfdv33.Comprobante Load(string folder, string name, [CallerFilePath] string source = "")
        {
            return cfdv33.Comprobante.LoadFromFile(Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(source)), folder, "Data", name));
        }

        [Fact]
        public void ReceptorNomina_FromThePayrollComplement_NoneForAnInvoice()
        {
            cfdv33.Comprobante recibo = Load("Core", "cfdi33_nomina12.xml");
            var nomina = new CLS_ReciboBAL().CreateReceptorNominaObject(recibo.Complemento.Any);

            Assert.Equal("0042", nomina.Receptor.NumEmpleado);
            Assert.Equal("XOJI740919MDFDMN05", nomina.Receptor.Curp);
            Assert.Equal("P252W", nomina.Receptor.Antigüedad);
            Assert.Single(new CLS_ReciboBAL().CreateNomina12Object3_3_List(null, recibo));

            cfdv33.Comprobante factura = Load("Zalrevik", "cfdi33.xml");
            Assert.Null(new CLS_ReciboBAL().CreateReceptorNominaObject(factura.Complemento.Any));
            Assert.Empty(new CLS_ReciboBAL().CreateNomina12Object3_3_List(null, factura));
        }
    }
}

// ERP payment reconciliation: CLS_PagosERP_DAL.ConciliarPagos runs the reconciliation of CLS_PagoConciliado_DAL,
// whose steps reach the callback; with no SQL Server here the stored procedure's call is where it stops. A payment is
// stored in the book PagosERP that the install creates, under the columns the DAL writes, reads and queries. The
// reconciled rows are grouped by payment with the key, id and payment UUID by which the save step relates their invoices.
// An imported row that cannot be converted stops the import with its error instead of being left out.
// The payments report shows each SAT payment once, related to the ERP invoices of its document.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BackgroundTask;
using LORVAVEX.PROCNASA.BusinessLayer;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class PagosErpTests
    {
        [Fact]
        public void ConciliarPagosRunsTheReconciliationUpToItsStoredProcedure()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            var steps = new List<string>();
            var callBack = new CLS_BackgroundCallBack();
            callBack.GralCallBack += (sender, e) => steps.Add(e.Response.StepCustom);

            var error = Assert.Throws<Exception>(() => new CLS_PagosERP_DAL { CallBack = callBack }.ConciliarPagos());

            Assert.Equal(new[] { "Iniciando el proceso de conciliación...", "Verificar Datos Pagos SAT", "Conciliar Base de datos DATASET" }, steps);
            Assert.StartsWith("Hubo problemas al conciliar los pagos: Ocurrió un error al intentar conciliar pagos", error.Message);
        }

        [Fact]
        public void APaymentIsReadAndQueriedByTheColumnsOfTheBookTheInstallCreates()
        {
            var table = JobsEnvironment.HeaderTable(JobsEnvironment.InstalledBook(CLS_PagosERP_DAL.BookName));
            var row = table.Rows.Add(9);
            row["NoDocumentoPago"] = "PAGO-1";
            row["UUIDPago"] = "6f1c2a34-1b2c-4d5e-8f90-0a1b2c3d4e02";
            row["MontoPago"] = "1160.5";
            row["FechaPago"] = "2024-12-02";
            row["has_error"] = "True";

            var pago = new CLS_PagosERP_DAL().GetEntityObject(row);

            Assert.Equal(new object[] { 9, "PAGO-1", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02", 1160.5, new DateTime(2024, 12, 2), true },
                new object[] { pago.Id, pago.NoDocumentoPago, pago.UUIDPago, pago.MontoPago, pago.FechaPago, pago.HasError });
            var queries = string.Join(" ", typeof(Resources).GetProperties(BindingFlags.Public | BindingFlags.Static | BindingFlags.DeclaredOnly)
                .Where(p => p.Name.StartsWith("CLS_PagosERP_")).Select(p => (string)p.GetValue(null, null)));
            Assert.Contains("FROM " + CLS_PagosERP_DAL.BookName + " P", queries);
            Assert.All(Regex.Matches(queries, @"\b[PE]\.(\w+)").Cast<Match>(), column => Assert.True(table.Columns.Contains(column.Groups[1].Value), column.Value));
        }

        [Fact]
        public void AnImportedRowWhoseErrorFlagIsNoBooleanStopsTheImportInsteadOfBeingDropped()
        {
            var book = JobsEnvironment.HeaderTable(JobsEnvironment.InstalledBook(CLS_PagosERP_DAL.BookName));
            var origen = book.Clone();
            origen.Columns.Remove("has_error");
            origen.Columns.Add("has_error", typeof(int));
            var fila = origen.Rows.Add();
            fila["NoDocumentoPago"] = "PAGO-1";
            fila["MontoPago"] = "1160.5";
            fila["has_error"] = 1;
            var dal = new CLS_PagosERP_DAL();
            typeof(CLS_PagosERP_DAL).GetField("_entity", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(dal, new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo { Id = 7 });

            var error = Assert.Throws<TargetInvocationException>(() => typeof(CLS_PagosERP_DAL).GetMethod("InsertarBookPagoERP", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(dal, new object[] { book, fila, 0 })).InnerException;

            Assert.StartsWith("Error al insertar el pago del ERP: ", error.Message);
            Assert.Empty(book.Rows);
        }

        [Fact]
        public void TheReportRelatesEachSatPaymentToTheErpInvoicesOfItsDocument()
        {
            var resultado = new DataSet();
            var filas = resultado.Tables.Add("Table");
            foreach (var columna in new[] { "NoDocumentoPago", "UUIDPago", "SerieFactura", "FolioFactura", "UUIDFactura", "Resultado", "Comentarios" })
                filas.Columns.Add(columna);
            filas.Columns.Add("ImporteFactura", typeof(decimal));
            filas.Columns.Add("Importe_Pagado_ERP", typeof(decimal));
            filas.Rows.Add("PAGO-1", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02", "A", "10", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01", "Pago Completo", null, 580.25m, 580.25m);
            filas.Rows.Add("PAGO-1", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02", "A", "11", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E03", "Pago Completo", null, 580.25m, null);
            filas.Rows.Add("PAGO-2", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E05", "B", "20", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E04", "No Pagado", null, 100m, null);

            var reporte = (DataSet)typeof(CLS_PagosERP_DAL).GetMethod("AgregarSubTablas", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(new CLS_PagosERP_DAL(), new object[] { filas });

            Assert.Equal(new[] { "Principal", "SAT", "ERP" }, reporte.Tables.Cast<DataTable>().Select(t => t.TableName));
            Assert.Equal(2, reporte.Tables["SAT"].Rows.Count);
            var pago = reporte.Tables["SAT"].Rows[0];
            Assert.Equal("6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02", pago["UUIDPago"]);
            Assert.Equal(new[] { "10", "11" }, pago.GetChildRows("ERP").Select(f => (string)f["FolioFactura"]));
        }

        [Fact]
        public void AReconciledPaymentIsGroupedWithTheKeyIdAndUuidThatTheSaveStepRelatesItsInvoicesBy()
        {
            GLOBAL.CONFIG = new CLS_Config99();
            string llave = StringLookup.wk(996619678);
            var filas = new DataTable();
            foreach (var columna in new[] { "RFCEmisorSAT", "RFCEmpresa", "RFCReceptorSAT", "RFCEmpresaSAT", "NombreEmisorSAT", "Clave", "RFC", "RazonSocial",
                "FechaPago", "FormaPago", "Moneda", "TipoComprobante", "TipoCambio", "MontoPago", "SeriePago", "FolioPago", "UUIDPago", "FechaPagoSAT",
                "FechaFacturacionSAT", "FechaTimbradoSAT", "MonedaSAT", "MontoPagoSAT", "ExisteSAT", "DatosCorrectos", "ExisteEmpresa", "Notificar",
                "CorreoProveedor", "NoDocumentoPago", "UUIDPagoSAT", "UUIDFactura", "ImportePagado", "Mensajes", "Errores", llave })
                filas.Columns.Add(columna);
            filas.Columns.Add("IdPago", typeof(int));
            string uuidPago = "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E02";
            var facturas = new[] { "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01", "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E03" };
            for (int i = 0; i < facturas.Length; i++)
            {
                var fila = filas.Rows.Add();
                fila["RFC"] = "BBB010101BBB";
                fila["FechaPago"] = "2024-12-02";
                fila["Moneda"] = "MXN";
                fila["MontoPago"] = "1160.50";
                fila["ExisteSAT"] = "True";
                fila["DatosCorrectos"] = "True";
                fila["Notificar"] = "False";
                fila["NoDocumentoPago"] = "PAGO-1";
                fila["UUIDPagoSAT"] = uuidPago;
                fila["UUIDFactura"] = facturas[i];
                fila["ImportePagado"] = "580.25";
                fila[llave] = string.Format(StringLookup.wk(996499098), "PAGO-1", uuidPago);
                fila["IdPago"] = i;
            }

            var pagos = (DataSet)typeof(CLS_PagoConciliado_DAL).GetMethod("SepararPagosFacturas", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(new CLS_PagoConciliado_DAL(), new object[] { filas });
            var relacion = new DataRelation("PagosConciliadosDetalle", pagos.Tables[0].Columns[llave], pagos.Tables[1].Columns[llave]);
            pagos.Relations.Add(relacion);

            var pago = pagos.Tables[0].Rows.Cast<DataRow>().Single();
            pago["IdPago"] = 41;
            Assert.Equal(uuidPago, pago["UUIDPagoSAT"]);
            Assert.Equal(facturas, pago.GetChildRows(relacion).Select(f => (string)f["UUIDFactura"]));
        }
    }
}

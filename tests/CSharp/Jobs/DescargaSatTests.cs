// The download job against the SAT stand-in, through CLS_SATWSProcess's own request, verification and package
// download and the job's entry CLS_Execute.ExecuteOption, each up to where it stops here: the e.firma, the
// verifications and the user live in the project's SQL Server, which does not run on this machine.
using System;
using System.IO;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.PROCNASA;
using LORVAVEX.PROCNASA.BusinessLayer;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class DescargaSatTests
    {
        [Fact]
        public void StopsAtTheProjectDatabaseBeforeTheSat()
        {
            JobsEnvironment.StartStandIns();
            var domain = JobsEnvironment.CreateConfiguredDomain();
            try
            {
                domain.DoCallBack(Download);
                Assert.Equal("Error al solicitar:Error al generar el PFX: El archivo PFX es nulo o inválido o incompleto", (string)domain.GetData("Solicitud"));
                Assert.Null(domain.GetData("IdSolicitud"));
                Assert.True((bool)domain.GetData("SinVerificacion"));
                Assert.Equal(0, (int)domain.GetData("Paquetes"));
                Assert.NotEqual(string.Empty, (string)domain.GetData("ErrorDescarga"));
                Assert.StartsWith("No se estableció la Cadena de Conexión", (string)domain.GetData("Job"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static void Download()
        {
            GLOBAL.CONFIG = new CLS_Config99 { SystemConnectionString = "Data Source=127.0.0.1,1;Initial Catalog=eBook;Connect Timeout=2" };
            var solicitud = new CLS_SolicitudInfo
            {
                RFCSolicitante = "AAA010101AAA", RFCReceptor = "AAA010101AAA",
                FechaInicial = new DateTime(2024, 3, 1), FechaFinal = new DateTime(2024, 3, 31, 23, 59, 59)
            };
            AppDomain.CurrentDomain.SetData("Solicitud", CLS_SATWSProcess.SendRequestWSSAT(ref solicitud));
            AppDomain.CurrentDomain.SetData("IdSolicitud", solicitud.IdSolicitud);
            AppDomain.CurrentDomain.SetData("SinVerificacion", CLS_SATWSProcess.VerifyRequestWSSAT(ref solicitud) == null);

            solicitud.IdSolicitud = "6F1C2A34-1B2C-4D5E-8F90-0A1B2C3D4E01";
            string error = string.Empty;
            string carpeta = Path.Combine(Path.GetTempPath(), "descarga-tests-" + Guid.NewGuid().ToString("N"));
            AppDomain.CurrentDomain.SetData("Paquetes", CLS_SATWSProcess.DownloadFromSWSAT(ref solicitud, carpeta, ref error).Count);
            AppDomain.CurrentDomain.SetData("ErrorDescarga", error);

            var respuesta = (CLS_ServerZeroClient.Response)new CLS_Execute().ExecuteOption(Guid.NewGuid().ToString(), "usuario clave DescargarCfdi 1 id=1", carpeta);
            AppDomain.CurrentDomain.SetData("Job", respuesta.OK ? "OK" : respuesta.Description);
        }
    }
}

// The download job against the SAT stand-in: sign-in token, request, verification and package download,
// signed and authorised the way CLS_SATWSProcess does it, through the satellite's SAT clients.
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.ServiceModel;
using System.ServiceModel.Channels;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using Xunit;

namespace AuditaNET.Tests.Jobs
{
    public class DescargaSatTests
    {
        private const string Rfc = "AAA010101AAA";
        private const string Password = "12345678a";

        [Fact]
        public void DownloadsPackagesWithTheReceivedCfdiOfThePeriod()
        {
            JobsEnvironment.StartStandIns();
            var domain = JobsEnvironment.CreateConfiguredDomain();
            try
            {
                domain.DoCallBack(Download);
                Assert.Equal(2, (int)domain.GetData("NumeroCFDIs"));
                Assert.Equal(new[] { "F1.xml", "F2.xml" }, (string[])domain.GetData("Archivos"));
                Assert.Equal("5004", (string)domain.GetData("CodEstatusPaqueteInexistente"));
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static void Authorize(string token)
        {
            var httpRequestProperty = new HttpRequestMessageProperty();
            httpRequestProperty.Headers["Authorization"] = "WRAP access_token=\"" + token + "\"";
            OperationContext.Current.OutgoingMessageProperties[HttpRequestMessageProperty.Name] = httpRequestProperty;
        }

        private static void Download()
        {
            var pfx = Path.Combine((string)AppDomain.CurrentDomain.GetData("DataFolder"), "fiel.pfx");
            var token = CLS_SATWSProcess.GetToken(pfx, Password);

            global::AuditaNET.Requester.RespuestaSolicitudDescMasTercero solicitud;
            var requester = new global::AuditaNET.Requester.SolicitaDescargaServiceClient();
            using (new OperationContextScope(requester.InnerChannel))
            {
                Authorize(token);
                solicitud = requester.SolicitaDescarga(new global::AuditaNET.Requester.SolicitudDescargaMasivaTercero
                {
                    RfcSolicitante = Rfc, RfcReceptor = Rfc,
                    FechaInicial = new DateTime(2024, 3, 1), FechaFinal = new DateTime(2024, 3, 31, 23, 59, 59),
                    TipoSolicitud = global::AuditaNET.Requester.TipoDescargaMasivaTerceros.CFDI,
                    Signature = CLS_SATWSProcess.SignatureRequester(pfx, Password)
                });
            }

            global::AuditaNET.Verifier.RespuestaVerificaSolicitudDescMasTercero verificacion;
            var verifier = new global::AuditaNET.Verifier.VerificaSolicitudDescargaServiceClient();
            using (new OperationContextScope(verifier.InnerChannel))
            {
                Authorize(token);
                verificacion = verifier.VerificaSolicitudDescarga(new global::AuditaNET.Verifier.VerificaSolicitudDescargaMasivaTercero
                {
                    IdSolicitud = solicitud.IdSolicitud, RfcSolicitante = Rfc, Signature = CLS_SATWSProcess.SignatureVerifier(pfx, Password)
                });
            }
            AppDomain.CurrentDomain.SetData("NumeroCFDIs", verificacion.NumeroCFDIs);

            var downloader = new global::AuditaNET.Downloader.DescargaMasivaTercerosServiceClient();
            var archivos = verificacion.IdsPaquetes.SelectMany(paquete =>
            {
                using (new OperationContextScope(downloader.InnerChannel))
                {
                    Authorize(token);
                    Stream zip;
                    var respuesta = downloader.Descargar(new global::AuditaNET.Downloader.PeticionDescargaMasivaTerceros
                    {
                        IdPaquete = paquete, RfcSolicitante = Rfc, Signature = CLS_SATWSProcess.SignatureDownloader(pfx, Password)
                    }, out zip);
                    if (respuesta.CodEstatus != "5000") throw new Exception(respuesta.Mensaje);
                    using (var archive = new ZipArchive(zip))
                        return archive.Entries.Select(e => e.Name).ToList();
                }
            }).OrderBy(n => n).ToArray();
            AppDomain.CurrentDomain.SetData("Archivos", archivos);

            using (new OperationContextScope(downloader.InnerChannel))
            {
                Authorize(token);
                Stream zip;
                var respuesta = downloader.Descargar(new global::AuditaNET.Downloader.PeticionDescargaMasivaTerceros
                {
                    IdPaquete = solicitud.IdSolicitud + "_99", RfcSolicitante = Rfc, Signature = CLS_SATWSProcess.SignatureDownloader(pfx, Password)
                }, out zip);
                AppDomain.CurrentDomain.SetData("CodEstatusPaqueteInexistente", respuesta.CodEstatus);
            }
        }
    }
}

// Stand-in for SAT's bulk-download web services (Descarga Masiva de CFDI), bound to 127.0.0.1 only.
// SatAutenticacion (8704) is a plain stand-in for the sign-in: it hands out a token and checks nothing.
// SatSolicitud (8705), SatVerificacion (8706) and SatDescarga (8707) do the work on this machine: a request
// (RFC, dates) is kept in a state folder; its verification gathers the CFDI XML files of the folder
// SAT_STANDIN_CFDI (default: SatCfdi beside this program) whose RFC and date fit, and packs them in zip
// packages (for a Metadata request, one text file of their metadata, fields separated by ~); the download serves
// a package as the SOAP message the client expects.
// State lives in SAT_STANDIN_STATE (default: <temp>/sat-standin), so the four may run in separate processes.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace StandInServers.Sat
{
    internal static class SatSoap
    {
        public const string Ns = "http://DescargaMasivaTerceros.sat.gob.mx";
        public const string NsAuth = "http://DescargaMasivaTerceros.gob.mx";
        public const int PackageSize = 200;

        public static string CfdiFolder
        {
            get
            {
                var folder = Environment.GetEnvironmentVariable("SAT_STANDIN_CFDI");
                return string.IsNullOrEmpty(folder) ? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SatCfdi") : folder;
            }
        }

        public static string StateFolder(string name)
        {
            var root = Environment.GetEnvironmentVariable("SAT_STANDIN_STATE");
            if (string.IsNullOrEmpty(root)) root = Path.Combine(Path.GetTempPath(), "sat-standin");
            var folder = Path.Combine(root, name);
            Directory.CreateDirectory(folder);
            return folder;
        }

        public static XElement ReadRequest(HttpListenerContext context, string element)
        {
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
            {
                var doc = XDocument.Parse(reader.ReadToEnd());
                return doc.Descendants().FirstOrDefault(e => e.Name.LocalName == element);
            }
        }

        public static bool Authorized(HttpListenerContext context)
        {
            var header = context.Request.Headers["Authorization"] ?? string.Empty;
            if (header.StartsWith("WRAP access_token=\"") && header.Length > "WRAP access_token=\"\"".Length) return true;
            context.Response.StatusCode = 401;
            return false;
        }

        public static string Attr(XElement element, string name)
        {
            var attribute = element?.Attributes().FirstOrDefault(a => string.Equals(a.Name.LocalName, name, StringComparison.OrdinalIgnoreCase));
            return attribute == null ? string.Empty : attribute.Value;
        }

        public static void Reply(HttpListenerContext context, XElement body, XElement header = null)
        {
            XNamespace s = "http://schemas.xmlsoap.org/soap/envelope/";
            var envelope = new XElement(s + "Envelope", new XAttribute(XNamespace.Xmlns + "s", s.NamespaceName));
            if (header != null) envelope.Add(new XElement(s + "Header", header));
            envelope.Add(new XElement(s + "Body", body));
            var bytes = new UTF8Encoding(false).GetBytes(envelope.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }
    }

    public class SatAutenticacion : IStandInService
    {
        public string Prefix { get { return "http://127.0.0.1:8704/"; } }

        public void Handle(HttpListenerContext context)
        {
            XNamespace ns = SatSoap.NsAuth;
            SatSoap.Reply(context, new XElement(ns + "AutenticaResponse",
                new XElement(ns + "AutenticaResult", Convert.ToBase64String(Guid.NewGuid().ToByteArray()))));
        }
    }

    public class SatSolicitud : IStandInService
    {
        public string Prefix { get { return "http://127.0.0.1:8705/"; } }

        public void Handle(HttpListenerContext context)
        {
            if (!SatSoap.Authorized(context)) return;
            var solicitud = SatSoap.ReadRequest(context, "solicitud");
            XNamespace ns = SatSoap.Ns;
            string id = string.Empty, codigo, mensaje;
            if (solicitud == null || SatSoap.Attr(solicitud, "RfcSolicitante") == string.Empty)
            {
                codigo = "301"; mensaje = "XML Mal Formado";
            }
            else
            {
                id = Guid.NewGuid().ToString().ToUpperInvariant();
                File.WriteAllLines(Path.Combine(SatSoap.StateFolder("solicitudes"), id + ".txt"), new[]
                {
                    SatSoap.Attr(solicitud, "RfcSolicitante"), SatSoap.Attr(solicitud, "RfcEmisor"), SatSoap.Attr(solicitud, "RfcReceptor"),
                    SatSoap.Attr(solicitud, "FechaInicial"), SatSoap.Attr(solicitud, "FechaFinal"), SatSoap.Attr(solicitud, "TipoSolicitud")
                });
                codigo = "5000"; mensaje = "Solicitud Aceptada";
            }
            SatSoap.Reply(context, new XElement(ns + "SolicitaDescargaResponse",
                new XElement(ns + "SolicitaDescargaResult", new XAttribute("IdSolicitud", id), new XAttribute("CodEstatus", codigo), new XAttribute("Mensaje", mensaje))));
        }
    }

    public class SatVerificacion : IStandInService
    {
        public string Prefix { get { return "http://127.0.0.1:8706/"; } }

        public void Handle(HttpListenerContext context)
        {
            if (!SatSoap.Authorized(context)) return;
            var solicitud = SatSoap.ReadRequest(context, "solicitud");
            XNamespace ns = SatSoap.Ns;
            var id = SatSoap.Attr(solicitud, "IdSolicitud");
            var file = Path.Combine(SatSoap.StateFolder("solicitudes"), id + ".txt");
            var result = new XElement(ns + "VerificaSolicitudDescargaResult");
            if (id == string.Empty || id.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 || !File.Exists(file))
            {
                result.Add(new XAttribute("CodEstatus", "5004"), new XAttribute("EstadoSolicitud", "5"), new XAttribute("CodigoEstadoSolicitud", "5004"),
                    new XAttribute("NumeroCFDIs", "0"), new XAttribute("Mensaje", "No se encontró la solicitud"));
            }
            else
            {
                var datos = File.ReadAllLines(file);
                var xmls = Matching(datos[1], datos[2], DateTime.Parse(datos[3]), DateTime.Parse(datos[4])).ToList();
                if (xmls.Count == 0)
                {
                    result.Add(new XAttribute("CodEstatus", "5000"), new XAttribute("EstadoSolicitud", "5"), new XAttribute("CodigoEstadoSolicitud", "5004"),
                        new XAttribute("NumeroCFDIs", "0"), new XAttribute("Mensaje", "No se encontró la información"));
                }
                else
                {
                    var paquetes = SatSoap.StateFolder("paquetes");
                    var ids = new List<string>();
                    for (int i = 0; i * SatSoap.PackageSize < xmls.Count; i++)
                    {
                        var idPaquete = string.Format("{0}_{1:00}", id, i + 1);
                        var zipPath = Path.Combine(paquetes, idPaquete + ".zip");
                        if (File.Exists(zipPath)) File.Delete(zipPath);
                        using (var zip = ZipFile.Open(zipPath, ZipArchiveMode.Create))
                        {
                            var grupo = xmls.Skip(i * SatSoap.PackageSize).Take(SatSoap.PackageSize);
                            if (datos.Length > 5 && datos[5] == "Metadata")
                                using (var writer = new StreamWriter(zip.CreateEntry(idPaquete + ".txt").Open(), new UTF8Encoding(false)))
                                    writer.Write(Metadata(grupo));
                            else
                                foreach (var xml in grupo)
                                    zip.CreateEntryFromFile(xml, Path.GetFileName(xml));
                        }
                        ids.Add(idPaquete);
                    }
                    result.Add(new XAttribute("CodEstatus", "5000"), new XAttribute("EstadoSolicitud", "3"), new XAttribute("CodigoEstadoSolicitud", "5000"),
                        new XAttribute("NumeroCFDIs", xmls.Count.ToString()), new XAttribute("Mensaje", "Solicitud Aceptada"));
                    result.Add(ids.Select(p => new XElement(ns + "IdsPaquetes", p)));
                }
            }
            SatSoap.Reply(context, new XElement(ns + "VerificaSolicitudDescargaResponse", result));
        }

        /// <summary>The metadata lines of the files, as SAT writes them: a header and one line per CFDI, fields separated by ~.</summary>
        private static string Metadata(IEnumerable<string> xmls)
        {
            var texto = new StringBuilder("Uuid~RfcEmisor~NombreEmisor~RfcReceptor~NombreReceptor~RfcPac~FechaEmision~FechaCertificacionSat~Monto~EfectoComprobante~Estatus~FechaCancelacion\r\n");
            foreach (var xml in xmls)
            {
                var comprobante = XDocument.Load(xml).Root;
                var emisor = comprobante.Elements().FirstOrDefault(e => e.Name.LocalName == "Emisor");
                var receptor = comprobante.Elements().FirstOrDefault(e => e.Name.LocalName == "Receptor");
                var timbre = comprobante.Descendants().FirstOrDefault(e => e.Name.LocalName == "TimbreFiscalDigital");
                texto.Append(string.Join("~", SatSoap.Attr(timbre, "UUID"), SatSoap.Attr(emisor, "Rfc"), SatSoap.Attr(emisor, "Nombre"),
                    SatSoap.Attr(receptor, "Rfc"), SatSoap.Attr(receptor, "Nombre"), SatSoap.Attr(timbre, "RfcProvCertif"),
                    SatSoap.Attr(comprobante, "Fecha").Replace('T', ' '), SatSoap.Attr(timbre, "FechaTimbrado").Replace('T', ' '),
                    SatSoap.Attr(comprobante, "Total"), SatSoap.Attr(comprobante, "TipoDeComprobante"), "1", string.Empty)).Append("\r\n");
            }
            return texto.ToString();
        }

        private static IEnumerable<string> Matching(string rfcEmisor, string rfcReceptor, DateTime desde, DateTime hasta)
        {
            if (!Directory.Exists(SatSoap.CfdiFolder)) yield break;
            foreach (var xml in Directory.GetFiles(SatSoap.CfdiFolder, "*.xml").OrderBy(f => f))
            {
                XElement comprobante;
                try { comprobante = XDocument.Load(xml).Root; }
                catch (Exception) { continue; }
                var emisor = comprobante.Elements().FirstOrDefault(e => e.Name.LocalName == "Emisor");
                var receptor = comprobante.Elements().FirstOrDefault(e => e.Name.LocalName == "Receptor");
                DateTime fecha;
                if (!DateTime.TryParse(SatSoap.Attr(comprobante, "Fecha"), out fecha) || fecha < desde || fecha > hasta) continue;
                if (rfcEmisor != string.Empty && !string.Equals(SatSoap.Attr(emisor, "Rfc"), rfcEmisor, StringComparison.OrdinalIgnoreCase)) continue;
                if (rfcReceptor != string.Empty && !string.Equals(SatSoap.Attr(receptor, "Rfc"), rfcReceptor, StringComparison.OrdinalIgnoreCase)) continue;
                yield return xml;
            }
        }
    }

    public class SatDescarga : IStandInService
    {
        public string Prefix { get { return "http://127.0.0.1:8707/"; } }

        public void Handle(HttpListenerContext context)
        {
            if (!SatSoap.Authorized(context)) return;
            var peticion = SatSoap.ReadRequest(context, "peticionDescarga");
            XNamespace ns = SatSoap.Ns;
            var id = SatSoap.Attr(peticion, "IdPaquete");
            var zipPath = Path.Combine(SatSoap.StateFolder("paquetes"), id + ".zip");
            var found = id != string.Empty && id.IndexOfAny(Path.GetInvalidFileNameChars()) < 0 && File.Exists(zipPath);
            var respuesta = new XElement(ns + "respuesta", new XAttribute(XNamespace.Xmlns + "h", ns.NamespaceName),
                new XAttribute("CodEstatus", found ? "5000" : "5004"),
                new XAttribute("Mensaje", found ? "Solicitud Aceptada" : "No se encontraron datos en el paquete informado"));
            SatSoap.Reply(context, new XElement(ns + "Paquete", found ? Convert.ToBase64String(File.ReadAllBytes(zipPath)) : string.Empty), respuesta);
        }
    }
}

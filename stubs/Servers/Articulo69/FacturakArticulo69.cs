// Stand-in for the Article 69 / 69-B web service (FacturakService: ValidateArticulo69Ex, ValidateArticulo69BEx),
// bound to 127.0.0.1:8708. It answers from a list file: ARTICULO69_LIST (default: Articulo69.txt beside this
// program), one RFC a line as  List|RFC|RazonSocial|Tipo|Date  where List is 69 or 69B and Date is yyyy-MM-dd.
// Lines starting with # are comments.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace StandInServers.Articulo69
{
    public class FacturakArticulo69 : IStandInService
    {
        private static readonly XNamespace Ns = "http://tempuri.org/";

        public string Prefix { get { return "http://127.0.0.1:8708/"; } }

        private static string ListFile
        {
            get
            {
                var file = Environment.GetEnvironmentVariable("ARTICULO69_LIST");
                return string.IsNullOrEmpty(file) ? Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Articulo69.txt") : file;
            }
        }

        public void Handle(HttpListenerContext context)
        {
            XDocument request;
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                request = XDocument.Parse(reader.ReadToEnd());
            var call = request.Descendants().First(e => e.Name.LocalName == "Body").Elements().First();
            var rfc = (call.Elements().FirstOrDefault(e => e.Name.LocalName == "RFC")?.Value ?? string.Empty).Trim().ToUpperInvariant();
            var lista = call.Name.LocalName == "ValidateArticulo69BEx" ? "69B" : "69";
            var entry = File.Exists(ListFile)
                ? File.ReadAllLines(ListFile).Where(l => l.Trim().Length > 0 && !l.StartsWith("#")).Select(l => l.Split('|'))
                    .FirstOrDefault(f => f.Length >= 5 && f[0].Trim() == lista && f[1].Trim().ToUpperInvariant() == rfc)
                : null;

            var result = new XElement(Ns + (call.Name.LocalName + "Result"), new XElement(Ns + "RFC", rfc));
            if (entry != null)
            {
                var fecha = DateTime.Parse(entry[4].Trim()).ToString("yyyy-MM-ddTHH:mm:ss");
                result.Add(new XElement(Ns + "RazonSocial", entry[2].Trim()), new XElement(Ns + "Tipo", entry[3].Trim()));
                if (lista == "69")
                    result.Add(new XElement(Ns + "Persona", rfc.Length == 12 ? "Moral" : "Física"),
                        new XElement(Ns + "FechaInicial", fecha), new XElement(Ns + "FechaPublicacion", fecha));
                else
                    result.Add(new XElement(Ns + "FechaSATpresunto", fecha), new XElement(Ns + "FechaDOFpresunto", fecha));
            }
            result.Add(new XElement(Ns + "IsArticulo69", entry != null ? "true" : "false"), new XElement(Ns + "HasError", "false"),
                new XElement(Ns + "Message", entry != null ? "RFC encontrado en la lista del artículo " + lista : "RFC no encontrado"));

            XNamespace s = "http://schemas.xmlsoap.org/soap/envelope/";
            var envelope = new XElement(s + "Envelope", new XAttribute(XNamespace.Xmlns + "s", s.NamespaceName),
                new XElement(s + "Body", new XElement(Ns + (call.Name.LocalName + "Response"), result)));
            var bytes = new UTF8Encoding(false).GetBytes(envelope.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }
    }
}

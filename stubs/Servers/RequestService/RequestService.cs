// Stand-in for the SAT Estuder web service (RequestService.Service, SOAP 1.1, the setting "RequestService") that
// 001's CLS_RequestService reaches, bound to http://127.0.0.1:8709/. It does the service's work on this machine: it
// keeps, in RequestService.xml beside this program, the requests it is asked about (each gets an id on first sight),
// their status updates and the downloads saved to it, and in RequestServicePackages the package backups sent to it;
// the Exist/Get/Find calls answer from them. It knows no client: GetClientSAT answers none, so backups and analysis
// on the central server stay unauthorised. Values travel encrypted as the client's CLS_Encryption reads them.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace StandInServers.RequestService
{
    public class RequestService : IStandInService
    {
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Ws = "http://tempuri.org/";
        static readonly object Gate = new object();

        public string Prefix { get { return "http://127.0.0.1:8709/"; } }

        public string StorePath { get; set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RequestService.xml");

        public void Handle(HttpListenerContext context)
        {
            XElement method = XDocument.Load(context.Request.InputStream).Descendants(Soap + "Body").Elements().First();
            XElement call = method.Descendants("call").First();
            string table = Program.Crypt((string)call.Element("operation").Element("infoSaling").Attribute("oooltttn"), false);
            var data = call.Element("requestInfo").Element("accusationInfo").Attributes().ToDictionary(a => a.Name.LocalName, a => Program.Crypt(a.Value, false));
            XElement answer;
            lock (Gate)
            {
                XDocument store = File.Exists(StorePath) ? XDocument.Load(StorePath) : new XDocument(new XElement("RequestService"));
                answer = Execute(store.Root, method, table, data);
                store.Save(StorePath);
            }
            string name = method.Name.LocalName;
            var reply = new XDocument(new XElement(Soap + "Envelope", new XElement(Soap + "Body",
                new XElement(Ws + (name + "Response"), new XElement(Ws + (name + "Result"), answer.ToString(SaveOptions.DisableFormatting))))));
            byte[] body = Encoding.UTF8.GetBytes(reply.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.OutputStream.Write(body, 0, body.Length);
        }

        XElement Execute(XElement store, XElement method, string table, System.Collections.Generic.Dictionary<string, string> data)
        {
            Func<string, string> value = key => data.ContainsKey(key) ? data[key] : string.Empty;
            Func<string, XElement[]> find = kind => store.Elements(kind).ToArray();
            switch (method.Name.LocalName)
            {
                case "GetRequestSAT":
                    {
                        XElement request = find("Request").FirstOrDefault(r => (string)r.Attribute("iSol") == value("iSol"));
                        if (request == null)
                            store.Add(request = Record(store, "Request", new XAttribute("iSol", value("iSol"))));
                        return Legacy(table == "SATGetRequest" ? "respuesta" : "accusation", (string)request.Attribute("Id"), "Solicitud registrada");
                    }
                case "ExistRequestSAT":
                    return Legacy("accusation", find("Request").Count(r => (string)r.Attribute("iSol") == value("iSol")).ToString(), string.Empty);
                case "UpdateRequestSAT":
                    {
                        XElement[] requests = find("Request").Where(r => (string)r.Attribute("Id") == value("cid")).ToArray();
                        foreach (XElement request in requests) request.SetAttributeValue("Estatus", value("TEPRE"));
                        return Legacy("accusation", requests.Length.ToString(), value("TEPRE"));
                    }
                case "GetClientSAT":
                    return Legacy("accusation", "0", "Cliente no autorizado");
                case "SaveDownloadSAT":
                    {
                        XElement download = Record(store, "Download", data.Select(d => new XAttribute(d.Key, d.Value)).ToArray());
                        store.Add(download);
                        return new XElement("Response", new XElement("Body", new XElement("Result",
                            new XAttribute("Id", Program.Crypt((string)download.Attribute("Id"), true)), new XAttribute("Message", Program.Crypt("Descarga registrada", true)))));
                    }
                case "GetDownloadSAT":
                case "FindDownloadsSAT":
                    return Legacy("accusation", find("Download").Count(d => (string)d.Attribute("IdSolicitud") == value("IdSolicitud")).ToString(), string.Empty);
                case "SavePackageBackSAT":
                    {
                        string id = value("identificador");
                        string folder = Path.Combine(Path.GetDirectoryName(StorePath), "RequestServicePackages");
                        Directory.CreateDirectory(folder);
                        File.WriteAllBytes(Path.Combine(folder, string.Join("_", id.Split(Path.GetInvalidFileNameChars())) + ".zip"),
                            Convert.FromBase64String((string)method.Element(Ws + "contentFile") ?? string.Empty));
                        XElement package = Record(store, "Package", new XAttribute("identificador", id));
                        store.Add(package);
                        return new XElement("Response", new XElement("Datos", new XElement("Respuesta",
                            new XAttribute("CveRespuesta", Program.Crypt((string)package.Attribute("Id"), true)), new XAttribute("Respuesta", Program.Crypt("Paquete respaldado", true)))));
                    }
                case "GetPackageBackSAT":
                    return Legacy("accusation", find("Package").Count(p => (string)p.Attribute("identificador") == value("VZWXn")).ToString(), string.Empty);
                default:
                    return Legacy("accusation", "0", string.Empty, "Operación no disponible: " + method.Name.LocalName);
            }
        }

        /// <summary>A new record of the store, numbered after the last one of its kind.</summary>
        static XElement Record(XElement store, string kind, params XAttribute[] values)
        {
            int id = store.Elements(kind).Select(e => (int)e.Attribute("Id")).DefaultIfEmpty(0).Max() + 1;
            return new XElement(kind, new XAttribute("Id", id), values);
        }

        /// <summary>The answer the client reads as legacy/transport/&lt;node&gt; with cujns (count or id), YQNCY (message) and GTABG (error).</summary>
        static XElement Legacy(string node, string count, string message, string error = "")
        {
            return new XElement("legacy", new XElement("transport", new XElement(node,
                new XAttribute("cujns", Program.Crypt(count, true)), new XAttribute("YQNCY", Program.Crypt(message, true)), new XAttribute("GTABG", Program.Crypt(error, true)))));
        }
    }
}

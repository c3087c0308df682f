// Stand-in for the licence server (the SOAP services LicenseService, LicenseService2012 and the
// framework's MinetraLicenseService), bound to http://127.0.0.1:8701/. It is no licence server:
// it grants nothing. It answers HelloWorld so the program can tell it is there, answers each call
// whose reply the program reads as a refusal with that refusal (no licence, no project, false,
// the reason a key is refused), and answers every other call with a SOAP fault.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace StandInServers.License
{
    public class LicenseService : IStandInService
    {
        public string Prefix { get { return "http://127.0.0.1:8701/"; } }

        private const string Refusal = "El servidor de licencias rechaza la solicitud.";

        public void Handle(HttpListenerContext context)
        {
            string operation = OperationOf(context.Request);
            string body;
            int status = 200;
            switch (operation)
            {
                case "HelloWorld":
                    body = Result(operation, "Servidor de licencias de sustitución: rechaza toda licencia.");
                    break;
                case "GetLicense":
                case "GetProject":
                case "GetProjectByCode":
                case "GetMinetraConnectionInfo":
                    body = Result(operation, null);
                    break;
                case "GetProjects":
                    body = Result(operation, "");
                    break;
                case "CanCreateNewProject":
                case "DeleteProject":
                case "RegisterSatelliteSerialKey":
                    body = Result(operation, "false");
                    break;
                case "VerifyLicenseExpiration":
                case "SatelliteSerialIsValidForRegister":
                    body = Result(operation, Refusal);
                    break;
                default:
                    body = Fault(Refusal + " (" + (operation ?? "?") + ")");
                    status = 500;
                    break;
            }
            byte[] bytes = Encoding.UTF8.GetBytes(body);
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }

        // The operation is the last part of the SOAPAction header, or else the name of the body's
        // first element.
        private static string OperationOf(HttpListenerRequest request)
        {
            string action = (request.Headers["SOAPAction"] ?? "").Trim('"');
            if (action.Length > 0) return action.Substring(action.LastIndexOf('/') + 1);
            try
            {
                using (var reader = new StreamReader(request.InputStream, request.ContentEncoding))
                {
                    XNamespace soap = "http://schemas.xmlsoap.org/soap/envelope/";
                    var content = XDocument.Parse(reader.ReadToEnd()).Root.Element(soap + "Body");
                    foreach (var element in content.Elements()) return element.Name.LocalName;
                }
            }
            catch (Exception) { }
            return null;
        }

        private static string Envelope(string content)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
                   "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\" " +
                   "xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\"><soap:Body>" + content + "</soap:Body></soap:Envelope>";
        }

        // value null: no result element (the client reads Nothing).
        private static string Result(string operation, string value)
        {
            string result = value == null ? "" : "<" + operation + "Result>" + System.Security.SecurityElement.Escape(value) + "</" + operation + "Result>";
            return Envelope("<" + operation + "Response xmlns=\"http://tempuri.org/\">" + result + "</" + operation + "Response>");
        }

        private static string Fault(string message)
        {
            return Envelope("<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" +
                            System.Security.SecurityElement.Escape(message) + "</faultstring></soap:Fault>");
        }
    }
}

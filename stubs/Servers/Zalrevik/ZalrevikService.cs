// Stand-in for the Zalrevik WCF service (IService, basicHttpBinding, SOAP 1.1) that 003's CreateProjectXtraUserControl
// reaches for the option "Zalrevik", bound to http://127.0.0.1:8703/. Its one called operation,
// GetZalrevikConnectionInfo, answers with the SQL Server connection of this machine kept in Zalrevik.xml beside this
// program (written with 127.0.0.1 and the user sa on first use), each value encrypted as the client's
// CLS_Encryption.Decrypt reads it.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace StandInServers.Zalrevik
{
    public class ZalrevikService : IStandInService
    {
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Ws = "http://tempuri.org/";
        static readonly XNamespace Entities = "http://schemas.datacontract.org/2004/07/ZalrevikWcfService.EntityObjects";

        public string Prefix { get { return "http://127.0.0.1:8703/"; } }

        public string ConfigPath { get; set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Zalrevik.xml");

        public void Handle(HttpListenerContext context)
        {
            XElement call = XDocument.Load(context.Request.InputStream).Descendants(Soap + "Body").Elements().First();
            if (call.Name.LocalName != "GetZalrevikConnectionInfo")
            {
                context.Response.StatusCode = 500;
                return;
            }
            if (!File.Exists(ConfigPath))
                new XElement("ConnectionInfo", new XElement("Server", "127.0.0.1"), new XElement("Login", "sa"), new XElement("Password", "")).Save(ConfigPath);
            XElement connection = XElement.Load(ConfigPath);
            var reply = new XElement(Soap + "Envelope", new XElement(Soap + "Body",
                new XElement(Ws + "GetZalrevikConnectionInfoResponse",
                    new XElement(Ws + "GetZalrevikConnectionInfoResult", new XAttribute(XNamespace.Xmlns + "a", Entities),
                        new[] { "Login", "Password", "Server" }.Select(n => new XElement(Entities + n, Program.Crypt((string)connection.Element(n), true)))))));
            byte[] body = Encoding.UTF8.GetBytes(reply.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.OutputStream.Write(body, 0, body.Length);
        }
    }
}

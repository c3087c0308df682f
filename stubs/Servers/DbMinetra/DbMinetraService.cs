// Stand-in for the DbMinetra web service (DbMinetraWS, SOAP 1.1) that 003's xCNC300010 reaches, bound to
// http://127.0.0.1:8702/. It does the service's work on this machine: it keeps, per licence serial, the DbMinetra
// connection, the licence and the root users it is sent, in DbMinetra.xml beside this program, and answers with
// their ids (above zero when stored).
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml.Linq;

namespace StandInServers.DbMinetra
{
    public class DbMinetraService : IStandInService
    {
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Ws = "http://tempuri.org/";
        static readonly object Gate = new object();

        public string Prefix { get { return "http://127.0.0.1:8702/"; } }

        public string StorePath { get; set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DbMinetra.xml");

        public void Handle(HttpListenerContext context)
        {
            XElement call = XDocument.Load(context.Request.InputStream).Descendants(Soap + "Body").Elements().First();
            int result;
            lock (Gate)
            {
                XDocument store = File.Exists(StorePath) ? XDocument.Load(StorePath) : new XDocument(new XElement("DbMinetra"));
                result = Execute(store.Root, call);
                store.Save(StorePath);
            }
            string name = call.Name.LocalName;
            var reply = new XDocument(new XElement(Soap + "Envelope", new XElement(Soap + "Body",
                new XElement(Ws + (name + "Response"), new XElement(Ws + (name + "Result"), result)))));
            byte[] body = Encoding.UTF8.GetBytes(reply.ToString(SaveOptions.DisableFormatting));
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.OutputStream.Write(body, 0, body.Length);
        }

        /// <summary>Stores what the call carries and returns the id of the stored record.</summary>
        static int Execute(XElement root, XElement call)
        {
            switch (call.Name.LocalName)
            {
                case "SaveDbMinetraConnection":
                    return Save(root, "Connection", (string)call.Element(Ws + "SerialKey"), null,
                        call.Element(Ws + "ConnectionInfo"), new XElement("LicenseId", (string)call.Element(Ws + "LicenseId")));
                case "SaveLicence":
                    XElement licence = call.Element(Ws + "LicenseInfo");
                    return Save(root, "Licence", (string)licence.Element(Ws + "SerialKey"), null, licence);
                case "SaveRootUser":
                    XElement user = call.Element(Ws + "UserInfo");
                    return Save(root, "RootUser", (string)call.Element(Ws + "SerialKey"), (string)user.Element(Ws + "Login"), user);
                default:
                    throw new InvalidOperationException("Unknown operation " + call.Name.LocalName);
            }
        }

        /// <summary>Replaces the record of that kind, serial (and login) or adds it with the next id.</summary>
        static int Save(XElement root, string kind, string serialKey, string login, XElement data, params XElement[] extra)
        {
            if (string.IsNullOrEmpty(serialKey)) return 0;
            XElement record = root.Elements(kind).FirstOrDefault(e => (string)e.Attribute("SerialKey") == serialKey
                                                                      && (string)e.Attribute("Login") == login);
            int id = record != null ? (int)record.Attribute("Id")
                                    : 1 + root.Elements(kind).Select(e => (int)e.Attribute("Id")).DefaultIfEmpty(0).Max();
            record?.Remove();
            record = new XElement(kind, new XAttribute("Id", id), new XAttribute("SerialKey", serialKey),
                data.Elements().Select(e => new XElement(e.Name.LocalName, e.Value)), extra);
            if (login != null) record.Add(new XAttribute("Login", login));
            root.Add(record);
            return id;
        }
    }
}

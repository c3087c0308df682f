using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer;
using Xunit;

namespace AuditaNET.Tests.Zalrevik
{
    /// <summary>
    /// Estatus de un CFDI ante el SAT: la expresión impresa que se envía y cómo se lee el acuse.
    /// </summary>
    public class CfdiStatusTests
    {
        private static string Acuse(string estado)
        {
            return "<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body><ConsultaResponse xmlns=\"http://tempuri.org/\">" +
                "<ConsultaResult xmlns:a=\"http://schemas.datacontract.org/2004/07/Sat.Cfdi.Negocio.ConsultaCfdi.Servicio\">" +
                "<a:CodigoEstatus>S - Comprobante obtenido satisfactoriamente.</a:CodigoEstatus><a:Estado>" + estado + "</a:Estado>" +
                "</ConsultaResult></ConsultaResponse></s:Body></s:Envelope>";
        }

        private static string Consultar(string estado, out string pedido)
        {
            TcpListener libre = new TcpListener(IPAddress.Loopback, 0);
            libre.Start();
            int puerto = ((IPEndPoint)libre.LocalEndpoint).Port;
            libre.Stop();
            string url = "http://127.0.0.1:" + puerto + "/ConsultaCFDIService.svc/";
            using (HttpListener listener = new HttpListener())
            {
                listener.Prefixes.Add(url);
                listener.Start();
                Task<string> servidor = Task.Run(() =>
                {
                    HttpListenerContext ctx = listener.GetContext();
                    string cuerpo = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                    byte[] respuesta = Encoding.UTF8.GetBytes(Acuse(estado));
                    ctx.Response.ContentType = "text/xml";
                    ctx.Response.OutputStream.Write(respuesta, 0, respuesta.Length);
                    ctx.Response.Close();
                    return cuerpo;
                });
                string resultado = new CLS_ComprobanteBAL { ServiceUrl = url }.EstatusAnteSAT("AAA010101AAA", "XAXX010101000", 1234.5, "ABCDEF01-2345-4678-9ABC-DEF012345678");
                pedido = servidor.Result;
                return resultado;
            }
        }

        [Fact]
        public void EstatusAnteSAT_SendsPrintedExpressionAndReadsCancelledAndValid()
        {
            string pedido;
            Assert.Equal("Cancelado", Consultar("Cancelado", out pedido));
            Assert.Contains("?re=AAA010101AAA&amp;rr=XAXX010101000&amp;tt=0000001234.500000&amp;id=ABCDEF01-2345-4678-9ABC-DEF012345678", pedido);
            Assert.Equal("No Cancelado", Consultar("Vigente", out pedido));
            Assert.Equal("No Encontrado", Consultar("No Encontrado", out pedido));
        }
    }
}

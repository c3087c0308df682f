using System;
using System.Configuration;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;

namespace LORVAVEX.MINETRA.Satelites.Zalrevik.Core.BusinessLayer
{
    /// <summary>
    /// Consulta del estatus de un CFDI en el servicio de consulta de CFDI del SAT (ConsultaCFDIService, método Consulta).
    /// La dirección del servicio se toma del valor "ConsultaCFDIService" de la configuración del programa.
    /// </summary>
    public class CLS_ComprobanteBAL
    {
        public const string ESTATUS_CANCELADO = "Cancelado";
        public const string ESTATUS_NO_CANCELADO = "No Cancelado";
        private const string SOAP_ACTION = "http://tempuri.org/IConsultaCFDIService/Consulta";

        #region Propiedades
        /// <summary>Dirección del servicio de consulta de CFDI.</summary>
        public string ServiceUrl { get; set; }
        #endregion

        public CLS_ComprobanteBAL()
        {
            ServiceUrl = ConfigurationManager.AppSettings["ConsultaCFDIService"];
        }

        #region Métodos públicos

        /// <summary>
        /// Estatus del CFDI ante el SAT: "Cancelado", "No Cancelado" (vigente), o el texto que dio el servicio
        /// (no encontrado, error) para que quien llama lo cuente como diferencia.
        /// </summary>
        public string EstatusAnteSAT(string RfcEmisor, string RfcReceptor, double Total, string UUID)
        {
            if (string.IsNullOrWhiteSpace(ServiceUrl)) return "Sin servicio de consulta de CFDI configurado";
            string expresion = string.Format(CultureInfo.InvariantCulture, "?re={0}&rr={1}&tt={2:0000000000.000000}&id={3}",
                RfcEmisor, RfcReceptor, Total, UUID);
            string sobre = "<s:Envelope xmlns:s=\"http://schemas.xmlsoap.org/soap/envelope/\"><s:Body>" +
                "<Consulta xmlns=\"http://tempuri.org/\"><expresionImpresa>" + SecurityElementEscape(expresion) +
                "</expresionImpresa></Consulta></s:Body></s:Envelope>";
            try
            {
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(ServiceUrl);
                request.Method = "POST";
                request.ContentType = "text/xml; charset=utf-8";
                request.Headers.Add("SOAPAction", "\"" + SOAP_ACTION + "\"");
                byte[] body = Encoding.UTF8.GetBytes(sobre);
                using (Stream stream = request.GetRequestStream()) stream.Write(body, 0, body.Length);
                XmlDocument respuesta = new XmlDocument();
                using (WebResponse response = request.GetResponse())
                using (Stream stream = response.GetResponseStream())
                {
                    respuesta.Load(stream);
                }
                XmlNode estado = respuesta.GetElementsByTagName("*").Cast<XmlNode>().FirstOrDefault(n => n.LocalName == "Estado");
                string texto = estado == null ? string.Empty : estado.InnerText.Trim();
                if (texto == "Vigente") return ESTATUS_NO_CANCELADO;
                if (texto == ESTATUS_CANCELADO) return ESTATUS_CANCELADO;
                return string.IsNullOrEmpty(texto) ? "Sin respuesta del servicio de consulta de CFDI" : texto;
            }
            catch (WebException ex)
            {
                return ex.Message;
            }
        }

        #endregion

        private static string SecurityElementEscape(string text)
        {
            return System.Security.SecurityElement.Escape(text);
        }
    }
}

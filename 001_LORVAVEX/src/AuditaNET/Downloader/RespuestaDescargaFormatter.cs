// Reads the reply of Descargar (the header "respuesta" and the base64 body "Paquete") into RespuestaDescargaMasivaTercerosSalida:
// Mono's XmlSerializer formatter reads no message headers and no unwrapped Stream body, so the reply is read here.
namespace AuditaNET.Downloader {
    using System;
    using System.ServiceModel.Channels;
    using System.ServiceModel.Description;
    using System.ServiceModel.Dispatcher;

    [AttributeUsage(AttributeTargets.Method)]
    public sealed class RespuestaDescargaFormatterAttribute : Attribute, IOperationBehavior {
        public void AddBindingParameters(OperationDescription operationDescription, BindingParameterCollection bindingParameters) { }
        public void ApplyClientBehavior(OperationDescription operationDescription, ClientOperation clientOperation) {
            clientOperation.Formatter = new RespuestaDescargaFormatter(clientOperation.Formatter);
        }
        public void ApplyDispatchBehavior(OperationDescription operationDescription, DispatchOperation dispatchOperation) { }
        public void Validate(OperationDescription operationDescription) { }
    }

    internal sealed class RespuestaDescargaFormatter : IClientMessageFormatter {
        private const string Ns = "http://DescargaMasivaTerceros.sat.gob.mx";
        private readonly IClientMessageFormatter inner;
        public RespuestaDescargaFormatter(IClientMessageFormatter inner) { this.inner = inner; }
        public Message SerializeRequest(MessageVersion messageVersion, object[] parameters) {
            return inner.SerializeRequest(messageVersion, parameters);
        }
        public object DeserializeReply(Message message, object[] parameters) {
            var result = new RespuestaDescargaMasivaTercerosSalida();
            int index = message.Headers.FindHeader("respuesta", Ns);
            if (index >= 0) {
                var header = message.Headers.GetReaderAtHeader(index);
                result.respuesta = new RespuestaDescargaMasivaTerceros { CodEstatus = header.GetAttribute("CodEstatus"), Mensaje = header.GetAttribute("Mensaje") };
            }
            if (!message.IsEmpty) {
                var body = message.GetReaderAtBodyContents();
                if (body.LocalName == "Paquete" && body.NamespaceURI == Ns)
                    result.Paquete = new System.IO.MemoryStream(Convert.FromBase64String(body.ReadElementContentAsString()));
            }
            return result;
        }
    }
}

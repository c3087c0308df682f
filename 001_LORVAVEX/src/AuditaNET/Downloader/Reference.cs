namespace AuditaNET.Downloader {
    
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ServiceModel.ServiceContractAttribute(Namespace="http://DescargaMasivaTerceros.sat.gob.mx", ConfigurationName="Downloader.IDescargaMasivaTercerosService")]
    public interface IDescargaMasivaTercerosService {
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://DescargaMasivaTerceros.sat.gob.mx/IDescargaMasivaTercerosService/Descargar", ReplyAction="http://DescargaMasivaTerceros.sat.gob.mx/IDescargaMasivaTercerosService/DescargarResponse")]
        [global::System.ServiceModel.XmlSerializerFormatAttribute()]
        [RespuestaDescargaFormatter()]
        RespuestaDescargaMasivaTercerosSalida Descargar(PeticionDescargaMasivaTercerosEntrada request);
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://DescargaMasivaTerceros.sat.gob.mx/IDescargaMasivaTercerosService/Descargar", ReplyAction="http://DescargaMasivaTerceros.sat.gob.mx/IDescargaMasivaTercerosService/DescargarResponse")]
        System.Threading.Tasks.Task<RespuestaDescargaMasivaTercerosSalida> DescargarAsync(PeticionDescargaMasivaTercerosEntrada request);
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public interface IDescargaMasivaTercerosServiceChannel : IDescargaMasivaTercerosService, System.ServiceModel.IClientChannel {
    }
    
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ServiceModel.MessageContractAttribute(WrapperName="PeticionDescargaMasivaTercerosEntrada", WrapperNamespace="http://DescargaMasivaTerceros.sat.gob.mx", IsWrapped=true)]
    public partial class PeticionDescargaMasivaTercerosEntrada {
        
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://DescargaMasivaTerceros.sat.gob.mx", Order=0)]
        public PeticionDescargaMasivaTerceros peticionDescarga;
        
        public PeticionDescargaMasivaTercerosEntrada() {
        }
    }
    
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public partial class RespuestaDescargaMasivaTercerosSalida {
        
        [global::System.ServiceModel.MessageHeaderAttribute(Namespace="http://DescargaMasivaTerceros.sat.gob.mx")]
        public RespuestaDescargaMasivaTerceros respuesta;
        
        [global::System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://DescargaMasivaTerceros.sat.gob.mx", Order=0)]
        public System.IO.Stream Paquete;
        
        public RespuestaDescargaMasivaTercerosSalida() {
        }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://DescargaMasivaTerceros.sat.gob.mx")]
    public class PeticionDescargaMasivaTerceros {
        
        [global::System.Xml.Serialization.XmlElementAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#", Order=0)]
        public SignatureType Signature { get; set; }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string IdPaquete { get; set; }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string RfcSolicitante { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://DescargaMasivaTerceros.sat.gob.mx")]
    public class RespuestaDescargaMasivaTerceros {
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string CodEstatus { get; set; }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute()]
        public string Mensaje { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class SignatureType {
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public SignedInfoType SignedInfo { get; set; }
        
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary", Order=1)]
        public byte[] SignatureValue { get; set; }
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public KeyInfoType KeyInfo { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class SignedInfoType {
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public CanonicalizationMethodType CanonicalizationMethod { get; set; }
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public SignatureMethodType SignatureMethod { get; set; }
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public ReferenceType Reference { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class SignatureMethodType {
        
        [global::System.Xml.Serialization.XmlAttributeAttribute(DataType="anyURI")]
        public string Algorithm { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class ReferenceType {
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public DigestMethodType DigestMethod { get; set; }
        
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary", Order=1)]
        public byte[] DigestValue { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class KeyInfoType {
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public X509DataType X509Data { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class X509DataType {
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public X509IssuerSerialType X509IssuerSerial { get; set; }
        
        [global::System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary", Order=1)]
        public byte[] X509Certificate { get; set; }
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class X509IssuerSerialType {
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string X509IssuerName { get; set; }
        
        [global::System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string X509SerialNumber { get; set; }
    }
}

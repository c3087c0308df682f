/*
 * Defines a client proxy for IDescargaMasivaTercerosService and two XML-serializable types from
 * the XML Signature namespace. Descargar wraps a PeticionDescargaMasivaTerceros in a
 * PeticionDescargaMasivaTercerosEntrada message and sends it through the ClientBase channel via
 * the explicit interface member. It then splits the reply into a respuesta return value and a
 * Paquete stream. The two signature types share one shape: an Algorithm URI attribute plus free
 * content in Any, and every setter notifies PropertyChanged listeners.
 */
namespace AuditaNET.Downloader {
    
    
    /// <summary>
    /// Serializes as the signature's canonicalization-method element: the algorithm URI becomes an
    /// attribute, and any child elements or text the type does not model are kept as raw XmlNode
    /// objects.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class CanonicalizationMethodType : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        private System.Xml.XmlNode[] anyField;
        
        private string algorithmField;
        
        public CanonicalizationMethodType() {
        }
        
        /// <summary>
        /// XmlText combined with XmlAnyElement lets the serializer place both loose text and
        /// unknown child elements into this one array.
        /// </summary>
        [global::System.Xml.Serialization.XmlTextAttribute()]
        [global::System.Xml.Serialization.XmlAnyElementAttribute(Order=0)]
        public System.Xml.XmlNode[] Any {
            get {
                return this.anyField;
            }
            set {
                this.anyField = value;
				// Raised on every assignment, even when the new value equals the old one.
				RaisePropertyChanged("Any");
            }
        }
        
        [global::System.Xml.Serialization.XmlAttributeAttribute(DataType="anyURI")]
        public string Algorithm {
            get {
                return this.algorithmField;
            }
            set {
                this.algorithmField = value;
				RaisePropertyChanged("Algorithm");
            }
        }
		
		public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Copies the event delegate to a local first, so the delegate checked for null is the same
		/// one invoked even if handlers are removed on another thread in between.
		/// </summary>
		protected void RaisePropertyChanged(string propertyName) {
			global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
			if ((propertyChanged != null)) {
				propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
    }
    
    /// <summary>
    /// Each constructor only picks how ClientBase resolves binding and address; all calls on an
    /// instance go through its single channel.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public class DescargaMasivaTercerosServiceClient : System.ServiceModel.ClientBase<IDescargaMasivaTercerosService>, IDescargaMasivaTercerosService {
        
        public DescargaMasivaTercerosServiceClient() {
        }
        
        public DescargaMasivaTercerosServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public DescargaMasivaTercerosServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DescargaMasivaTercerosServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DescargaMasivaTercerosServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        /// <summary>
        /// Sends the wrapped message. It is an explicit interface member hidden from IntelliSense,
        /// so callers normally use the unwrapped overload below.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        AuditaNET.Downloader.RespuestaDescargaMasivaTercerosSalida IDescargaMasivaTercerosService.Descargar(AuditaNET.Downloader.PeticionDescargaMasivaTercerosEntrada request) {
            return base.Channel.Descargar(request);
        }
        
        /// <summary>
        /// Trace: passing request P builds Entrada { peticionDescarga = P } and sends it; from
        /// reply R it sets Paquete = R.Paquete and returns R.respuesta. If the call throws, neither
        /// assignment is reached.
        /// </summary>
        public AuditaNET.Downloader.RespuestaDescargaMasivaTerceros Descargar(AuditaNET.Downloader.PeticionDescargaMasivaTerceros peticionDescarga, out System.IO.Stream Paquete) {
            AuditaNET.Downloader.PeticionDescargaMasivaTercerosEntrada inValue = new AuditaNET.Downloader.PeticionDescargaMasivaTercerosEntrada();
            inValue.peticionDescarga = peticionDescarga;
            // The cast to the interface is what reaches the explicit implementation above; a plain
            // call to Descargar(inValue) would not bind to it.
            AuditaNET.Downloader.RespuestaDescargaMasivaTercerosSalida retVal = ((AuditaNET.Downloader.IDescargaMasivaTercerosService)(this)).Descargar(inValue);
            Paquete = retVal.Paquete;
            return retVal.respuesta;
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<AuditaNET.Downloader.RespuestaDescargaMasivaTercerosSalida> AuditaNET.Downloader.IDescargaMasivaTercerosService.DescargarAsync(AuditaNET.Downloader.PeticionDescargaMasivaTercerosEntrada request) {
            return base.Channel.DescargarAsync(request);
        }
        
        /// <summary>
        /// Unlike the synchronous overload, this returns the whole Salida message, so the caller
        /// reads respuesta and Paquete from the awaited result.
        /// </summary>
        public System.Threading.Tasks.Task<AuditaNET.Downloader.RespuestaDescargaMasivaTercerosSalida> DescargarAsync(AuditaNET.Downloader.PeticionDescargaMasivaTerceros peticionDescarga) {
            AuditaNET.Downloader.PeticionDescargaMasivaTercerosEntrada inValue = new AuditaNET.Downloader.PeticionDescargaMasivaTercerosEntrada();
            inValue.peticionDescarga = peticionDescarga;
            return ((AuditaNET.Downloader.IDescargaMasivaTercerosService)(this)).DescargarAsync(inValue);
        }
    }

    /// <summary>
    /// Same shape as CanonicalizationMethodType, serialized as the signature's digest-method
    /// element with an anyURI Algorithm attribute and raw extra content in Any.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0")]
    [global::System.SerializableAttribute()]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    [global::System.Xml.Serialization.XmlTypeAttribute(Namespace="http://www.w3.org/2000/09/xmldsig#")]
    public class DigestMethodType : object, global::System.ComponentModel.INotifyPropertyChanged {
        
        private System.Xml.XmlNode[] anyField;
        
        private string algorithmField;
        
        public DigestMethodType() {
        }
        
        [global::System.Xml.Serialization.XmlAnyElementAttribute(Order=0)]
        [global::System.Xml.Serialization.XmlTextAttribute()]
        public System.Xml.XmlNode[] Any {
            get {
                return this.anyField;
            }
            set {
                this.anyField = value;
				RaisePropertyChanged("Any");
            }
        }

        [global::System.Xml.Serialization.XmlAttributeAttribute(DataType="anyURI")]
        public string Algorithm {
            get {
                return this.algorithmField;
            }
            set {
                this.algorithmField = value;
				RaisePropertyChanged("Algorithm");
            }
        }
		
		public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
		
		/// <summary>
		/// Same local-copy pattern as the canonicalization type, so a concurrent unsubscribe cannot
		/// null the delegate between the check and the call.
		/// </summary>
		protected void RaisePropertyChanged(string propertyName) {
			global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
			if ((propertyChanged != null)) {
				propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
    }
}

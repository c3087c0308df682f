namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.mx.com.facturak.www {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class CLS_ImportResultInfo {
        private bool resultField;
        
        private string errorMessageField;
        
        private bool hasErrorField;
        
        private int comprobanteIdField;
        
        public bool Result {
            get {
                return this.resultField;
            }
            set {
                this.resultField = value;
            }
        }
        
        public string ErrorMessage {
            get {
                return this.errorMessageField;
            }
            set {
                this.errorMessageField = value;
            }
        }
        
        public bool HasError {
            get {
                return this.hasErrorField;
            }
            set {
                this.hasErrorField = value;
            }
        }
        
        public int ComprobanteId {
            get {
                return this.comprobanteIdField;
            }
            set {
                this.comprobanteIdField = value;
            }
        }
    }
}

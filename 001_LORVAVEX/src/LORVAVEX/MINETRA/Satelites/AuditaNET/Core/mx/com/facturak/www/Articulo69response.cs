namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.mx.com.facturak.www {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class Articulo69response {
        private string rFCField;
        
        private string razonSocialField;
        
        private string tipoField;
        
        private string personaField;
        
        private System.DateTime fechaInicialField;
        
        private System.DateTime fechaPublicacionField;
        
        private bool isArticulo69Field;
        
        private bool hasErrorField;
        
        private string messageField;
        
        private string fha_Cambio_SATField;
        
        private string fha_Cambio_DocField;
        
        public string RFC {
            get {
                return this.rFCField;
            }
            set {
                this.rFCField = value;
            }
        }
        
        public string RazonSocial {
            get {
                return this.razonSocialField;
            }
            set {
                this.razonSocialField = value;
            }
        }
        
        public string Tipo {
            get {
                return this.tipoField;
            }
            set {
                this.tipoField = value;
            }
        }
        
        public string Persona {
            get {
                return this.personaField;
            }
            set {
                this.personaField = value;
            }
        }
        
        public System.DateTime FechaInicial {
            get {
                return this.fechaInicialField;
            }
            set {
                this.fechaInicialField = value;
            }
        }
        
        public System.DateTime FechaPublicacion {
            get {
                return this.fechaPublicacionField;
            }
            set {
                this.fechaPublicacionField = value;
            }
        }
        
        public bool IsArticulo69 {
            get {
                return this.isArticulo69Field;
            }
            set {
                this.isArticulo69Field = value;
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
        
        public string Message {
            get {
                return this.messageField;
            }
            set {
                this.messageField = value;
            }
        }
        
        public string Fha_Cambio_SAT {
            get {
                return this.fha_Cambio_SATField;
            }
            set {
                this.fha_Cambio_SATField = value;
            }
        }
        
        public string Fha_Cambio_Doc {
            get {
                return this.fha_Cambio_DocField;
            }
            set {
                this.fha_Cambio_DocField = value;
            }
        }
    }
}

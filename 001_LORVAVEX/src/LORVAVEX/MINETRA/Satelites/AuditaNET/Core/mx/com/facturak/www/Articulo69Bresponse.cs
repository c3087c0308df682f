namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.mx.com.facturak.www {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://tempuri.org/")]
    public class Articulo69Bresponse {
        private string rFCField;
        
        private string razonSocialField;
        
        private string tipoField;
        
        private string infoSATpresuntoField;
        
        private string infoDOFpresuntoField;
        
        private string infoDesvirtuaronField;
        
        private string infoDefinitivoField;
        
        private System.DateTime fechaSATpresuntoField;
        
        private System.DateTime fechaDOFpresuntoField;
        
        private System.DateTime fechaSATdesvirtuaronField;
        
        private System.DateTime fechaDOFdesvirtuaronField;
        
        private System.DateTime fechaSATdefinitivoField;
        
        private System.DateTime fechaDOFdefinitivoField;
        
        private bool isArticulo69Field;
        
        private bool hasErrorField;
        
        private string messageField;
        
        private string infosentenciafavorableField;
        
        private string fechaSATsentenciafavorableField;
        
        private string infosentenciafavorable2Field;
        
        private string fechaDOFsentenciafavorableField;
        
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
        
        public string InfoSATpresunto {
            get {
                return this.infoSATpresuntoField;
            }
            set {
                this.infoSATpresuntoField = value;
            }
        }
        
        public string InfoDOFpresunto {
            get {
                return this.infoDOFpresuntoField;
            }
            set {
                this.infoDOFpresuntoField = value;
            }
        }
        
        public string InfoDesvirtuaron {
            get {
                return this.infoDesvirtuaronField;
            }
            set {
                this.infoDesvirtuaronField = value;
            }
        }
        
        public string InfoDefinitivo {
            get {
                return this.infoDefinitivoField;
            }
            set {
                this.infoDefinitivoField = value;
            }
        }
        
        public System.DateTime FechaSATpresunto {
            get {
                return this.fechaSATpresuntoField;
            }
            set {
                this.fechaSATpresuntoField = value;
            }
        }
        
        public System.DateTime FechaDOFpresunto {
            get {
                return this.fechaDOFpresuntoField;
            }
            set {
                this.fechaDOFpresuntoField = value;
            }
        }
        
        public System.DateTime FechaSATdesvirtuaron {
            get {
                return this.fechaSATdesvirtuaronField;
            }
            set {
                this.fechaSATdesvirtuaronField = value;
            }
        }
        
        public System.DateTime FechaDOFdesvirtuaron {
            get {
                return this.fechaDOFdesvirtuaronField;
            }
            set {
                this.fechaDOFdesvirtuaronField = value;
            }
        }
        
        public System.DateTime FechaSATdefinitivo {
            get {
                return this.fechaSATdefinitivoField;
            }
            set {
                this.fechaSATdefinitivoField = value;
            }
        }
        
        public System.DateTime FechaDOFdefinitivo {
            get {
                return this.fechaDOFdefinitivoField;
            }
            set {
                this.fechaDOFdefinitivoField = value;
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
        
        public string Infosentenciafavorable {
            get {
                return this.infosentenciafavorableField;
            }
            set {
                this.infosentenciafavorableField = value;
            }
        }
        
        public string FechaSATsentenciafavorable {
            get {
                return this.fechaSATsentenciafavorableField;
            }
            set {
                this.fechaSATsentenciafavorableField = value;
            }
        }
        
        public string Infosentenciafavorable2 {
            get {
                return this.infosentenciafavorable2Field;
            }
            set {
                this.infosentenciafavorable2Field = value;
            }
        }
        
        public string FechaDOFsentenciafavorable {
            get {
                return this.fechaDOFsentenciafavorableField;
            }
            set {
                this.fechaDOFsentenciafavorableField = value;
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

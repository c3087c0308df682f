namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.RequestService {
    
    
    /// <remarks>
    /// Web service of the SAT Estuder application (requests, downloads and package backups of the satellite).
    /// The address comes from the setting "RequestService" (appSettings of the host's configuration file).
    /// </remarks>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="ServiceSoap", Namespace="http://tempuri.org/")]
    public partial class Service : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        // Read before the base constructor runs: under Mono it resets a secondary domain's configuration.
        private static readonly string configuredUrl = System.Configuration.ConfigurationManager.AppSettings["RequestService"];

        public Service() {
            this.Url = configuredUrl;
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExistRequestSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string ExistRequestSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("ExistRequestSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetRequestSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetRequestSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("GetRequestSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDownloadSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetDownloadSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("GetDownloadSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetClientSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("GetClientSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetPackageBackSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetPackageBackSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("GetPackageBackSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveRequestSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string SaveRequestSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("SaveRequestSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDownloadSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string SaveDownloadSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("SaveDownloadSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveRecordPackageSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string SaveRecordPackageSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("SaveRecordPackageSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateRequestSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string UpdateRequestSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("UpdateRequestSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/FindDownloadsSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string FindDownloadsSAT(System.Xml.XmlNode xmlData) {
            object[] results = this.Invoke("FindDownloadsSAT", new object[] {
                        xmlData});
            return ((string)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFilePackageBackSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")]
        public byte[] GetFilePackageBackSAT(System.Xml.XmlNode xmlData, ref string errorMessage) {
            object[] results = this.Invoke("GetFilePackageBackSAT", new object[] {
                        xmlData,
                        errorMessage});
            errorMessage = ((string)(results[1]));
            return ((byte[])(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SavePackageBackSAT", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string SavePackageBackSAT(System.Xml.XmlNode xmlData, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] contentFile) {
            object[] results = this.Invoke("SavePackageBackSAT", new object[] {
                        xmlData,
                        contentFile});
            return ((string)(results[0]));
        }
    }
}

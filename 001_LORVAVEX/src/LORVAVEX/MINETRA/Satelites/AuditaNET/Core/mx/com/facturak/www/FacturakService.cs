namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.mx.com.facturak.www {
    using System;
    using System.Web.Services;
    using System.Diagnostics;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    /// <remarks>
    /// The address comes from the setting "FacturakService" (appSettings of the host's configuration file);
    /// without it the client goes to the stand-in on this machine.
    /// </remarks>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="FacturakServiceSoap", Namespace="http://tempuri.org/")]
    public partial class FacturakService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        // Read before the base constructor runs: under Mono it resets a secondary domain's configuration.
        private static readonly string configuredUrl = System.Configuration.ConfigurationManager.AppSettings["FacturakService"];

        public FacturakService() {
            this.Url = configuredUrl ?? "http://127.0.0.1:8708/FacturakService.asmx";
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69Ex", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public Articulo69response ValidateArticulo69Ex(string RFC) {
            object[] results = this.Invoke("ValidateArticulo69Ex", new object[] {
                        RFC});
            return ((Articulo69response)(results[0]));
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ValidateArticulo69BEx", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public Articulo69Bresponse ValidateArticulo69BEx(string RFC) {
            object[] results = this.Invoke("ValidateArticulo69BEx", new object[] {
                        RFC});
            return ((Articulo69Bresponse)(results[0]));
        }
    }
}

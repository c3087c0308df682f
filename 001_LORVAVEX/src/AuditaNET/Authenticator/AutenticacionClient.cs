/*
 * Wraps a WCF channel for the IAutenticacion contract so callers can request authentication
 * without handling the channel directly. Each constructor only chooses how ClientBase finds the
 * binding and address, and both operations forward unchanged to that one channel.
 */
namespace AuditaNET.Authenticator {
    
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerStepThroughAttribute()]
    public class AutenticacionClient : System.ServiceModel.ClientBase<IAutenticacion>, IAutenticacion {
        
        /// <summary>
        /// Uses the IAutenticacion endpoint found in the application configuration.
        /// </summary>
        public AutenticacionClient() {
        }
        
        public AutenticacionClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public AutenticacionClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public AutenticacionClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public AutenticacionClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        /// <summary>
        /// Blocks until the service replies and returns its string as received; there is no catch,
        /// so channel faults reach the caller.
        /// </summary>
        public string Autentica() {
            return base.Channel.Autentica();
        }
        
        public System.Threading.Tasks.Task<string> AutenticaAsync() {
            return base.Channel.AutenticaAsync();
        }
    }
}

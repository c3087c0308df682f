namespace AuditaNET.Authenticator {
    
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [global::System.ServiceModel.ServiceContractAttribute(Namespace="http://DescargaMasivaTerceros.gob.mx", ConfigurationName="Authenticator.IAutenticacion")]
    public interface IAutenticacion {
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://DescargaMasivaTerceros.gob.mx/IAutenticacion/Autentica", ReplyAction="http://DescargaMasivaTerceros.gob.mx/IAutenticacion/AutenticaResponse")]
        string Autentica();
        
        [global::System.ServiceModel.OperationContractAttribute(Action="http://DescargaMasivaTerceros.gob.mx/IAutenticacion/Autentica", ReplyAction="http://DescargaMasivaTerceros.gob.mx/IAutenticacion/AutenticaResponse")]
        System.Threading.Tasks.Task<string> AutenticaAsync();
    }
    
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public interface IAutenticacionChannel : IAutenticacion, System.ServiceModel.IClientChannel {
    }
}

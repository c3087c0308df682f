' The Zalrevik service contract of the ZalrevikService reference, the generated piece that was missing.
' Its endpoint ("BasicHttpBinding_IService") is in app.config.
Namespace ZalrevikService

    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ZalrevikService.IService")>
    Public Interface IService

        <System.ServiceModel.OperationContractAttribute()>
        Sub DoWork()

        <System.ServiceModel.OperationContractAttribute()>
        Function HelloWorld() As String

        <System.ServiceModel.OperationContractAttribute()>
        Function GetUser(ByVal User As String) As ContactInfo

        <System.ServiceModel.OperationContractAttribute()>
        Function GetUserById(ByVal UserId As Integer) As ContactInfo

        <System.ServiceModel.OperationContractAttribute()>
        Function ActivateUser(ByVal UserId As Integer) As ContactInfo

        <System.ServiceModel.OperationContractAttribute()>
        Function ContactConfigurationIsValid(ByVal ContactInfo As ContactInfo) As Boolean

        <System.ServiceModel.OperationContractAttribute()>
        Function ContactEmailExists(ByVal Email As String) As Boolean

        <System.ServiceModel.OperationContractAttribute()>
        Function ContactUserNameExists(ByVal UserName As String) As Boolean

        <System.ServiceModel.OperationContractAttribute()>
        Function SaveContact(ByVal ContactInfo As ContactInfo) As Integer

        <System.ServiceModel.OperationContractAttribute()>
        Function RegisterZalrevikPurchase(ByVal ZalrevikUserId As Integer, ByVal LicenseOrderId As Integer) As Boolean

        <System.ServiceModel.OperationContractAttribute()>
        Function GetZalrevikConnectionInfo() As ConnectionInfo

    End Interface

End Namespace

' Defines the client side of a service contract: two data-contract types, ConnectionInfo and
' ContactInfo, and ServiceClient, which hands each contract call to the channel that ClientBase
' manages. Data flows out as arguments to ServiceClient methods and comes back as deserialized
' ContactInfo or ConnectionInfo objects, Booleans, Integers or a String. Both data types raise
' PropertyChanged on every stored change, so they can be bound to WinForms controls. Each also
' keeps any members it does not declare in ExtensionData, so an object received from the service
' and sent back keeps those extra values.
Option Strict On
Option Explicit On


Namespace ZalrevikService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ConnectionInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/ZalrevikWcfService.EntityObject"& _ 
        "s"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ConnectionInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized leaves this out of binary serialization. DataContractSerializer fills it
        ''' through IExtensibleDataObject with any incoming members this contract lacks, and writes
        ''' them out again when the object is sent.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving the
        ''' field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LoginField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PasswordField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ServerField As String
        
        ''' <summary>
        ''' Browsable(False) hides the extension data from the designer's property grid.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMember puts this property on the wire under the name Login, within the contract
        ''' namespace set on the class, which must match the service's contract for values to
        ''' arrive.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Login() As String
            Get
                Return Me.LoginField
            End Get
            Set
                ' ReferenceEquals compares string instances, not contents. An equal string held in
                ' a different instance is still stored and raises the event. Assigning Nothing
                ' when the field is already Nothing does neither.
                If (Object.ReferenceEquals(Me.LoginField, value) <> true) Then
                    Me.LoginField = value
                    ' Raised after the field is stored, so a handler that reads Login sees the new
                    ' value.
                    Me.RaisePropertyChanged("Login")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Password() As String
            Get
                Return Me.PasswordField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PasswordField, value) <> true) Then
                    Me.PasswordField = value
                    Me.RaisePropertyChanged("Password")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Server() As String
            Get
                Return Me.ServerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ServerField, value) <> true) Then
                    Me.ServerField = value
                    Me.RaisePropertyChanged("Server")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Bindings and other listeners subscribe here and receive the property name of each
        ''' change.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached. Each name passed in must match its
        ''' property name exactly, or bound controls will not refresh.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ContactInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/ZalrevikWcfService.EntityObject"& _ 
        "s"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ContactInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Plays the same role as in ConnectionInfo and holds members that ContactInfo does not
        ''' declare.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EmailField As String
        
        ''' <summary>
        ''' When the service omits Id, this stays at the Integer default of 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsActivatedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PasswordField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UserNameField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Email() As String
            Get
                Return Me.EmailField
            End Get
            Set
                If (Object.ReferenceEquals(Me.EmailField, value) <> true) Then
                    Me.EmailField = value
                    Me.RaisePropertyChanged("Email")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Integer
            Get
                Return Me.IdField
            End Get
            Set
                ' Integer.Equals compares by value. Setting Id to 5 when it is already 5 raises
                ' nothing, while changing it from 5 to 6 stores the value and raises "Id".
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsActivated() As Boolean
            Get
                Return Me.IsActivatedField
            End Get
            Set
                ' Compares the Boolean by value, so only a true change from False to True, or
                ' back, raises "IsActivated".
                If (Me.IsActivatedField.Equals(value) <> true) Then
                    Me.IsActivatedField = value
                    Me.RaisePropertyChanged("IsActivated")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Password() As String
            Get
                Return Me.PasswordField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PasswordField, value) <> true) Then
                    Me.PasswordField = value
                    Me.RaisePropertyChanged("Password")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UserName() As String
            Get
                Return Me.UserNameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UserNameField, value) <> true) Then
                    Me.UserNameField = value
                    Me.RaisePropertyChanged("UserName")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ServiceClient
        Inherits System.ServiceModel.ClientBase(Of LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService)
        Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService
        
        ''' <summary>
        ''' Takes the endpoint for this contract from the application configuration. ClientBase
        ''' throws if the configuration has no such endpoint, or more than one, unless a name is
        ''' given.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a configured endpoint by its name, taking both its binding and its address from
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding of the named configured endpoint but sends calls to the given address
        ''' string instead.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file: the binding and the address are both supplied in code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Sub DoWork() Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.DoWork
            ' Each contract method forwards directly to MyBase.Channel. ClientBase creates the
            ' channel on first access, and service faults and communication errors reach the
            ' caller as exceptions.
            MyBase.Channel.DoWork
        End Sub
        
        Public Function HelloWorld() As String Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.HelloWorld
            ' Returns the string exactly as the service sends it back.
            Return MyBase.Channel.HelloWorld
        End Function
        
        Public Function GetUser(ByVal User As String) As LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.ContactInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.GetUser
            ' The service looks the contact up from a string, and the result is whatever
            ' ContactInfo it returns after deserialization, Nothing included.
            Return MyBase.Channel.GetUser(User)
        End Function
        
        Public Function GetUserById(ByVal UserId As Integer) As LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.ContactInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.GetUserById
            ' Looks the contact up by its numeric Id, which matches ContactInfo.Id.
            Return MyBase.Channel.GetUserById(UserId)
        End Function
        
        Public Function ActivateUser(ByVal UserId As Integer) As LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.ContactInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.ActivateUser
            ' The returned ContactInfo lets the caller read IsActivated as the service reports it
            ' after the call.
            Return MyBase.Channel.ActivateUser(UserId)
        End Function
        
        Public Function ContactConfigurationIsValid(ByVal ContactInfo As LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.ContactInfo) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.ContactConfigurationIsValid
            ' The whole ContactInfo is serialized, ExtensionData included, and the service's
            ' verdict comes back as a Boolean.
            Return MyBase.Channel.ContactConfigurationIsValid(ContactInfo)
        End Function
        
        Public Function ContactEmailExists(ByVal Email As String) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.ContactEmailExists
            ' Only the email string is sent, and the answer is a Boolean.
            Return MyBase.Channel.ContactEmailExists(Email)
        End Function
        
        Public Function ContactUserNameExists(ByVal UserName As String) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.ContactUserNameExists
            ' Checks a user name in the same way, with only the string sent and a Boolean
            ' returned.
            Return MyBase.Channel.ContactUserNameExists(UserName)
        End Function
        
        Public Function SaveContact(ByVal ContactInfo As LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.ContactInfo) As Integer Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.SaveContact
            ' Returns the Integer the service reports for the saved contact. Its meaning is
            ' defined by the service, not here.
            Return MyBase.Channel.SaveContact(ContactInfo)
        End Function
        
        ''' <summary>
        ''' Both ids are Integer, so swapping the two arguments still compiles. The service receives
        ''' ZalrevikUserId first and LicenseOrderId second.
        ''' </summary>
        Public Function RegisterZalrevikPurchase(ByVal ZalrevikUserId As Integer, ByVal LicenseOrderId As Integer) As Boolean Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.RegisterZalrevikPurchase
            ' Arguments are passed on in the order they are declared, and the Boolean result comes
            ' back unchanged.
            Return MyBase.Channel.RegisterZalrevikPurchase(ZalrevikUserId, LicenseOrderId)
        End Function
        
        Public Function GetZalrevikConnectionInfo() As LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.ConnectionInfo Implements LORVAVEX.MINETRA.WinForms.Chk_Net.ZalrevikService.IService.GetZalrevikConnectionInfo
            ' Takes no arguments and returns a ConnectionInfo carrying Login, Password and Server
            ' exactly as the service supplies them.
            Return MyBase.Channel.GetZalrevikConnectionInfo
        End Function
    End Class
End Namespace

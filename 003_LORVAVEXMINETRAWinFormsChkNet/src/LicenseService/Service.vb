' Wraps a remote SOAP service as a client proxy that the WinForms program calls for serial and
' license lookups, project creation and deletion, CFDI registration and queries, and library
' listings. Every remote operation comes in four parts: a blocking function that calls Invoke and
' casts the first result, two ...Async overloads that start the same request with InvokeAsync, and
' a private completion handler that turns the raw InvokeCompletedEventArgs into a typed event.
' Each operation's completion delegate is held in its own field and created on first async use.
' The endpoint comes from application settings. The Url and UseDefaultCredentials properties share
' one flag, so default credentials are switched on only for a localhost endpoint on port 1024 or
' above, until a caller sets them directly.
Namespace LicenseService

    ''' <summary>
    ''' The binding name ServiceSoap and its namespace must match the service description the server
    ''' publishes. DebuggerStepThrough makes the debugger step over these members rather than into
    ''' them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' One SendOrPostCallback per remote operation, each Nothing until the first ...Async call
        ''' for that operation creates it. After that, every later async call for the same operation
        ''' reuses the same delegate instead of allocating a new one.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        Private GetSerialTableOperationCompleted As System.Threading.SendOrPostCallback

        Private UpdateVerificationDataOperationCompleted As System.Threading.SendOrPostCallback

        Private GetClientTableForLicenseOperationCompleted As System.Threading.SendOrPostCallback

        Private GetProjectTableForSerialOperationCompleted As System.Threading.SendOrPostCallback

        Private GetProjectAllInfoTableOperationCompleted As System.Threading.SendOrPostCallback

        Private GetProjectDatabaseUsesOperationCompleted As System.Threading.SendOrPostCallback

        Private DeleteProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private CreateProjectOperationCompleted As System.Threading.SendOrPostCallback

        Private RegisterCFDIOperationCompleted As System.Threading.SendOrPostCallback

        Private ExisteCFDIOperationCompleted As System.Threading.SendOrPostCallback

        Private TieneFoliosActivosOperationCompleted As System.Threading.SendOrPostCallback

        Private PuedeTibrarCFDIOperationCompleted As System.Threading.SendOrPostCallback

        Private RecuperaCFDIOperationCompleted As System.Threading.SendOrPostCallback

        Private ObtenCategoriasDeBibliotecasOperationCompleted As System.Threading.SendOrPostCallback

        Private ObtenLicenciasBibliotecasOperationCompleted As System.Threading.SendOrPostCallback

        Private ObtenProyectosBibliotecasOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' While False, moving Url from a local address to a non-local one turns default
        ''' credentials off automatically. It becomes True when the constructor finds a non-local
        ''' starting endpoint, or when any caller assigns UseDefaultCredentials, and after that Url
        ''' changes leave credentials alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' Order matters here. Url is assigned first through the shadowed setter, and only then is
        ''' the same local check run on the new value to choose the credential mode. Example: a
        ''' setting whose host is localhost on port 8080 ends with default credentials on and the
        ''' flag False; a remote host on port 80 ends with the flag True.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The setting is read once per instance, so changing it later does not move proxies
            ' that already exist. The shadowed Url setter runs here while
            ' useDefaultCredentialsSetExplicitly still holds its default False. If the base Url is
            ' still Nothing or empty, the local check inside the setter returns False and no
            ' credential change happens.
            Me.Url = My.MySettings.Default.CHK_NETWinForms_LicenseService_Service
            ' Host localhost with port 8080 passes this check, so default credentials are turned
            ' on. Assigning through Me.UseDefaultCredentials also sets the flag to True through
            ' the shadowed setter, which is why the next line puts it back to False. That leaves
            ' the Url setter free to turn credentials off again if the proxy is later pointed at
            ' another host.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A host other than localhost, or a port below 1024 such as 80 or 443, lands here.
                ' Setting the flag True means later Url changes never touch the credential
                ' setting, and UseDefaultCredentials keeps whatever value the base class holds.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows the base Url so that switching endpoints can also switch credentials. Code that
        ''' holds this proxy typed as SoapHttpClientProtocol reaches the base property instead and
        ''' skips this logic, because Shadows does not override.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local, nobody has chosen
                ' credentials, and the new address is not local. Example: localhost:8080 to a
                ' remote host on 443 turns default credentials off. Localhost:8080 to
                ' localhost:9090 leaves them on. A proxy that started remote never reaches the
                ' body, since its flag is True.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False. Going through the
                    ' shadowed setter would mark the choice as explicit and stop any later
                    ' automatic switching.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The assignment comes after the check, because the check must read the old
                ' address from MyBase.Url before it is replaced.
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadowed so that any caller's choice is remembered. From then on, changing Url keeps the
        ''' credentials exactly as set here.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Marking the choice as explicit disables the automatic switch-off in the Url
                ' setter for the rest of this instance's life.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' One event per remote operation, raised only by that operation's completion handler. VB
        ''' gives each event a hidden backing field named with an Event suffix, and the handlers
        ''' test that field before raising.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler

        Public Event GetSerialTableCompleted As GetSerialTableCompletedEventHandler

        Public Event UpdateVerificationDataCompleted As UpdateVerificationDataCompletedEventHandler

        Public Event GetClientTableForLicenseCompleted As GetClientTableForLicenseCompletedEventHandler

        Public Event GetProjectTableForSerialCompleted As GetProjectTableForSerialCompletedEventHandler

        Public Event GetProjectAllInfoTableCompleted As GetProjectAllInfoTableCompletedEventHandler

        Public Event GetProjectDatabaseUsesCompleted As GetProjectDatabaseUsesCompletedEventHandler

        Public Event DeleteProjectCompleted As DeleteProjectCompletedEventHandler

        Public Event CreateProjectCompleted As CreateProjectCompletedEventHandler

        Public Event RegisterCFDICompleted As RegisterCFDICompletedEventHandler

        Public Event ExisteCFDICompleted As ExisteCFDICompletedEventHandler

        Public Event TieneFoliosActivosCompleted As TieneFoliosActivosCompletedEventHandler

        Public Event PuedeTibrarCFDICompleted As PuedeTibrarCFDICompletedEventHandler

        Public Event RecuperaCFDICompleted As RecuperaCFDICompletedEventHandler

        Public Event ObtenCategoriasDeBibliotecasCompleted As ObtenCategoriasDeBibliotecasCompletedEventHandler

        Public Event ObtenLicenciasBibliotecasCompleted As ObtenLicenciasBibliotecasCompletedEventHandler

        Public Event ObtenProyectosBibliotecasCompleted As ObtenProyectosBibliotecasCompletedEventHandler

        ''' <summary>
        ''' Document/literal wrapped style puts one element in the request body, named after the
        ''' operation and holding the parameters, sent with the given SOAPAction. The action and
        ''' namespaces must match what the server expects. Every operation below uses the same
        ''' settings and differs only in its name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty argument array because HelloWorld takes no parameters.
            ' Invoke finds this method by the name passed in, blocks until the response arrives,
            ' and throws on a SOAP fault or transport error instead of returning.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            ' results(0) holds the single return value, cast to String. A value of another type
            ' would raise InvalidCastException here.
            Return CType(results(0),String)
        End Function

        ''' <summary>
        ''' Without a userState, simultaneous calls cannot be told apart by CancelAsync or in the
        ''' completed event's arguments.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub

        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' The delegate is created on first use and kept, so each later call passes the same
            ' instance.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once. The response reaches OnHelloWorldOperationCompleted through the
            ' callback, posted to the synchronization context that was current when the call
            ' started; from a WinForms form, that is the UI thread.
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Receives an InvokeCompletedEventArgs boxed as Object and re-raises it as the typed
        ''' HelloWorldCompleted event.
        ''' </summary>
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the event's backing delegate. When no handler is
            ' attached, the result is dropped without building any event arguments.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged. Reading
                ' the typed result out of them is left to HelloWorldCompletedEventArgs.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSerialTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSerialTable(ByVal SerialKey As String) As System.Data.DataTable
            ' The serial key is the only argument. Invoke serializes the array by position against
            ' this method's parameter list, so the array order must follow the signature.
            Dim results() As Object = Me.Invoke("GetSerialTable", New Object() {SerialKey})
            ' CType passes a Nothing result through as Nothing and raises InvalidCastException if
            ' results(0) holds something other than a DataTable.
            Return CType(results(0),DataTable)
        End Function

        Public Overloads Sub GetSerialTableAsync(ByVal SerialKey As String)
            Me.GetSerialTableAsync(SerialKey, Nothing)
        End Sub

        ''' <summary>
        ''' userState comes back untouched in GetSerialTableCompletedEventArgs. It is also the key
        ''' CancelAsync uses to find this pending call.
        ''' </summary>
        Public Overloads Sub GetSerialTableAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetSerialTableOperationCompleted Is Nothing) Then
                Me.GetSerialTableOperationCompleted = AddressOf Me.OnGetSerialTableOperationCompleted
            End If
            Me.InvokeAsync("GetSerialTable", New Object() {SerialKey}, Me.GetSerialTableOperationCompleted, userState)
        End Sub

        Private Sub OnGetSerialTableOperationCompleted(ByVal arg As Object)
            ' Skips all work when nothing is subscribed to GetSerialTableCompleted; the response
            ' is then simply discarded.
            If (Not (Me.GetSerialTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSerialTableCompleted(Me, New GetSerialTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpdateVerificationData", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateVerificationData(ByVal LicenseId As Integer) As Boolean
            ' LicenseId is boxed as an Integer. CType of a Nothing result to Boolean yields False,
            ' so an empty reply cannot be told apart from a False reply at this point.
            Dim results() As Object = Me.Invoke("UpdateVerificationData", New Object() {LicenseId})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub UpdateVerificationDataAsync(ByVal LicenseId As Integer)
            Me.UpdateVerificationDataAsync(LicenseId, Nothing)
        End Sub

        Public Overloads Sub UpdateVerificationDataAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            ' Lazily created like the other completion delegates; the field is shared by every
            ' UpdateVerificationData async call on this instance.
            If (Me.UpdateVerificationDataOperationCompleted Is Nothing) Then
                Me.UpdateVerificationDataOperationCompleted = AddressOf Me.OnUpdateVerificationDataOperationCompleted
            End If
            Me.InvokeAsync("UpdateVerificationData", New Object() {LicenseId}, Me.UpdateVerificationDataOperationCompleted, userState)
        End Sub

        Private Sub OnUpdateVerificationDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateVerificationDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateVerificationDataCompleted(Me, New UpdateVerificationDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetClientTableForLicense", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetClientTableForLicense(ByVal LicenseId As Integer) As System.Data.DataTable
            ' Takes an integer license id instead of a serial string, but uses the same DataTable
            ' return path as GetSerialTable.
            Dim results() As Object = Me.Invoke("GetClientTableForLicense", New Object() {LicenseId})
            Return CType(results(0),DataTable)
        End Function

        Public Overloads Sub GetClientTableForLicenseAsync(ByVal LicenseId As Integer)
            Me.GetClientTableForLicenseAsync(LicenseId, Nothing)
        End Sub

        Public Overloads Sub GetClientTableForLicenseAsync(ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.GetClientTableForLicenseOperationCompleted Is Nothing) Then
                Me.GetClientTableForLicenseOperationCompleted = AddressOf Me.OnGetClientTableForLicenseOperationCompleted
            End If
            ' Concurrent calls share one completion delegate, so the userState passed here is what
            ' lets a handler match each reply to its request.
            Me.InvokeAsync("GetClientTableForLicense", New Object() {LicenseId}, Me.GetClientTableForLicenseOperationCompleted, userState)
        End Sub

        Private Sub OnGetClientTableForLicenseOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetClientTableForLicenseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetClientTableForLicenseCompleted(Me, New GetClientTableForLicenseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectTableForSerial", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectTableForSerial(ByVal SerialKey As String) As System.Data.DataTable
            ' On the wire, only the operation name and SOAPAction tell this call apart from
            ' GetSerialTable; the argument is the same single serial key.
            Dim results() As Object = Me.Invoke("GetProjectTableForSerial", New Object() {SerialKey})
            Return CType(results(0),DataTable)
        End Function

        Public Overloads Sub GetProjectTableForSerialAsync(ByVal SerialKey As String)
            Me.GetProjectTableForSerialAsync(SerialKey, Nothing)
        End Sub

        Public Overloads Sub GetProjectTableForSerialAsync(ByVal SerialKey As String, ByVal userState As Object)
            If (Me.GetProjectTableForSerialOperationCompleted Is Nothing) Then
                Me.GetProjectTableForSerialOperationCompleted = AddressOf Me.OnGetProjectTableForSerialOperationCompleted
            End If
            Me.InvokeAsync("GetProjectTableForSerial", New Object() {SerialKey}, Me.GetProjectTableForSerialOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectTableForSerialOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the result of an async GetProjectTableForSerial call is
            ' lost, so callers must subscribe before starting it.
            If (Not (Me.GetProjectTableForSerialCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectTableForSerialCompleted(Me, New GetProjectTableForSerialCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectAllInfoTable", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectAllInfoTable(ByVal ProjectId As Integer) As System.Data.DataTable
            ' ProjectId is sent as an Integer, and the reply is cast to a DataTable the same way
            ' as the other table operations.
            Dim results() As Object = Me.Invoke("GetProjectAllInfoTable", New Object() {ProjectId})
            Return CType(results(0),DataTable)
        End Function

        Public Overloads Sub GetProjectAllInfoTableAsync(ByVal ProjectId As Integer)
            Me.GetProjectAllInfoTableAsync(ProjectId, Nothing)
        End Sub

        Public Overloads Sub GetProjectAllInfoTableAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectAllInfoTableOperationCompleted Is Nothing) Then
                Me.GetProjectAllInfoTableOperationCompleted = AddressOf Me.OnGetProjectAllInfoTableOperationCompleted
            End If
            Me.InvokeAsync("GetProjectAllInfoTable", New Object() {ProjectId}, Me.GetProjectAllInfoTableOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectAllInfoTableOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectAllInfoTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectAllInfoTableCompleted(Me, New GetProjectAllInfoTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProjectDatabaseUses", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProjectDatabaseUses(ByVal ProjectId As Integer) As Integer
            Dim results() As Object = Me.Invoke("GetProjectDatabaseUses", New Object() {ProjectId})
            ' Integer return: CType of a Nothing result gives 0, and a non-numeric value raises an
            ' exception.
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub GetProjectDatabaseUsesAsync(ByVal ProjectId As Integer)
            Me.GetProjectDatabaseUsesAsync(ProjectId, Nothing)
        End Sub

        Public Overloads Sub GetProjectDatabaseUsesAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.GetProjectDatabaseUsesOperationCompleted Is Nothing) Then
                Me.GetProjectDatabaseUsesOperationCompleted = AddressOf Me.OnGetProjectDatabaseUsesOperationCompleted
            End If
            ' The ProjectId goes into a one-element array so that the async path sends exactly
            ' what the blocking GetProjectDatabaseUses sends.
            Me.InvokeAsync("GetProjectDatabaseUses", New Object() {ProjectId}, Me.GetProjectDatabaseUsesOperationCompleted, userState)
        End Sub

        Private Sub OnGetProjectDatabaseUsesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProjectDatabaseUsesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProjectDatabaseUsesCompleted(Me, New GetProjectDatabaseUsesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/DeleteProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteProject(ByVal ProjectId As Integer) As Boolean
            Dim results() As Object = Me.Invoke("DeleteProject", New Object() {ProjectId})
            ' Boolean return: a Nothing result converts to False, the same as an explicit False
            ' from the server.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer)
            Me.DeleteProjectAsync(ProjectId, Nothing)
        End Sub

        Public Overloads Sub DeleteProjectAsync(ByVal ProjectId As Integer, ByVal userState As Object)
            If (Me.DeleteProjectOperationCompleted Is Nothing) Then
                Me.DeleteProjectOperationCompleted = AddressOf Me.OnDeleteProjectOperationCompleted
            End If
            ' Starting several deletions at once is allowed; each completes through the same
            ' DeleteProjectCompleted event and is told apart by userState.
            Me.InvokeAsync("DeleteProject", New Object() {ProjectId}, Me.DeleteProjectOperationCompleted, userState)
        End Sub

        Private Sub OnDeleteProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteProjectCompleted(Me, New DeleteProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/CreateProject", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CreateProject(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String) As Integer
            ' The nine strings are sent in this exact order. Invoke pairs each array slot with the
            ' parameter at the same position, so reordering the array without the signature would
            ' send each value under its neighbour's element name. The Integer result becomes 0
            ' when the reply is Nothing.
            Dim results() As Object = Me.Invoke("CreateProject", New Object() {SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub CreateProjectAsync(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String)
            ' Passes Nothing as the tenth argument to reach the full overload.
            Me.CreateProjectAsync(SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase, Nothing)
        End Sub

        Public Overloads Sub CreateProjectAsync(ByVal SerialKey As String, ByVal ProjectName As String, ByVal ProjectCode As String, ByVal Server As String, ByVal UserName As String, ByVal Password As String, ByVal EbookDatabase As String, ByVal PasswordDatabase As String, ByVal EstuderDatabase As String, ByVal userState As Object)
            If (Me.CreateProjectOperationCompleted Is Nothing) Then
                Me.CreateProjectOperationCompleted = AddressOf Me.OnCreateProjectOperationCompleted
            End If
            ' The argument array here must stay identical to the one in CreateProject, so that
            ' both paths produce the same request.
            Me.InvokeAsync("CreateProject", New Object() {SerialKey, ProjectName, ProjectCode, Server, UserName, Password, EbookDatabase, PasswordDatabase, EstuderDatabase}, Me.CreateProjectOperationCompleted, userState)
        End Sub

        Private Sub OnCreateProjectOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateProjectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateProjectCompleted(Me, New CreateProjectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RegisterCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RegisterCFDI(ByVal CFDIInfo As CLS_CFDIInfo) As Boolean
            ' The CLS_CFDIInfo instance is handed to the SOAP serializer as one element. Only what
            ' that serializer writes out for the type reaches the server.
            Dim results() As Object = Me.Invoke("RegisterCFDI", New Object() {CFDIInfo})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo)
            Me.RegisterCFDIAsync(CFDIInfo, Nothing)
        End Sub

        Public Overloads Sub RegisterCFDIAsync(ByVal CFDIInfo As CLS_CFDIInfo, ByVal userState As Object)
            If (Me.RegisterCFDIOperationCompleted Is Nothing) Then
                Me.RegisterCFDIOperationCompleted = AddressOf Me.OnRegisterCFDIOperationCompleted
            End If
            ' The same object reference is serialized when the request is sent. Changing CFDIInfo
            ' between this call and the send can therefore change what goes out.
            Me.InvokeAsync("RegisterCFDI", New Object() {CFDIInfo}, Me.RegisterCFDIOperationCompleted, userState)
        End Sub

        Private Sub OnRegisterCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.RegisterCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RegisterCFDICompleted(Me, New RegisterCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ExisteCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ExisteCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As Boolean
            ' EmisorRfc, Serie and Folio are sent in that order. Folio is a Long, so it goes out
            ' as a 64-bit integer. A Nothing result becomes False.
            Dim results() As Object = Me.Invoke("ExisteCFDI", New Object() {EmisorRfc, Serie, Folio})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub ExisteCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.ExisteCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub

        Public Overloads Sub ExisteCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.ExisteCFDIOperationCompleted Is Nothing) Then
                Me.ExisteCFDIOperationCompleted = AddressOf Me.OnExisteCFDIOperationCompleted
            End If
            ' Passes the three key values in the same order as the blocking ExisteCFDI call.
            Me.InvokeAsync("ExisteCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.ExisteCFDIOperationCompleted, userState)
        End Sub

        Private Sub OnExisteCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.ExisteCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ExisteCFDICompleted(Me, New ExisteCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/TieneFoliosActivos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TieneFoliosActivos(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As Boolean
            ' Takes the same three-part key as ExisteCFDI and also returns a Boolean; only the
            ' operation name and SOAPAction differ.
            Dim results() As Object = Me.Invoke("TieneFoliosActivos", New Object() {EmisorRfc, Serie, Folio})
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub TieneFoliosActivosAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.TieneFoliosActivosAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub

        Public Overloads Sub TieneFoliosActivosAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.TieneFoliosActivosOperationCompleted Is Nothing) Then
                Me.TieneFoliosActivosOperationCompleted = AddressOf Me.OnTieneFoliosActivosOperationCompleted
            End If
            Me.InvokeAsync("TieneFoliosActivos", New Object() {EmisorRfc, Serie, Folio}, Me.TieneFoliosActivosOperationCompleted, userState)
        End Sub

        Private Sub OnTieneFoliosActivosOperationCompleted(ByVal arg As Object)
            If (Not (Me.TieneFoliosActivosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TieneFoliosActivosCompleted(Me, New TieneFoliosActivosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/PuedeTibrarCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PuedeTibrarCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As String
            ' Same key as ExisteCFDI, but the reply is a String. A reply of another type raises
            ' InvalidCastException here.
            Dim results() As Object = Me.Invoke("PuedeTibrarCFDI", New Object() {EmisorRfc, Serie, Folio})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub PuedeTibrarCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.PuedeTibrarCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub

        Public Overloads Sub PuedeTibrarCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.PuedeTibrarCFDIOperationCompleted Is Nothing) Then
                Me.PuedeTibrarCFDIOperationCompleted = AddressOf Me.OnPuedeTibrarCFDIOperationCompleted
            End If
            ' The string reply reaches the caller through PuedeTibrarCFDICompletedEventArgs, not
            ' through this method, which returns nothing.
            Me.InvokeAsync("PuedeTibrarCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.PuedeTibrarCFDIOperationCompleted, userState)
        End Sub

        Private Sub OnPuedeTibrarCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.PuedeTibrarCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PuedeTibrarCFDICompleted(Me, New PuedeTibrarCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecuperaCFDI", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RecuperaCFDI(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long) As String
            Dim results() As Object = Me.Invoke("RecuperaCFDI", New Object() {EmisorRfc, Serie, Folio})
            ' results(0) is cast to String and returned as received, with no further checks on its
            ' content.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub RecuperaCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long)
            Me.RecuperaCFDIAsync(EmisorRfc, Serie, Folio, Nothing)
        End Sub

        Public Overloads Sub RecuperaCFDIAsync(ByVal EmisorRfc As String, ByVal Serie As String, ByVal Folio As Long, ByVal userState As Object)
            If (Me.RecuperaCFDIOperationCompleted Is Nothing) Then
                Me.RecuperaCFDIOperationCompleted = AddressOf Me.OnRecuperaCFDIOperationCompleted
            End If
            ' The userState for this call also identifies it to CancelAsync. Reusing one state
            ' object for two pending calls makes them indistinguishable to the handler.
            Me.InvokeAsync("RecuperaCFDI", New Object() {EmisorRfc, Serie, Folio}, Me.RecuperaCFDIOperationCompleted, userState)
        End Sub

        Private Sub OnRecuperaCFDIOperationCompleted(ByVal arg As Object)
            If (Not (Me.RecuperaCFDICompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RecuperaCFDICompleted(Me, New RecuperaCFDICompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenCategoriasDeBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenCategoriasDeBibliotecas() As CLS_LibraryInfo()
            ' No parameters; the reply is an array of CLS_LibraryInfo. CType turns a Nothing
            ' result into Nothing rather than an empty array, so callers looping over it should
            ' check first.
            Dim results() As Object = Me.Invoke("ObtenCategoriasDeBibliotecas", New Object(-1) {})
            Return CType(results(0),CLS_LibraryInfo())
        End Function

        Public Overloads Sub ObtenCategoriasDeBibliotecasAsync()
            Me.ObtenCategoriasDeBibliotecasAsync(Nothing)
        End Sub

        Public Overloads Sub ObtenCategoriasDeBibliotecasAsync(ByVal userState As Object)
            If (Me.ObtenCategoriasDeBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenCategoriasDeBibliotecasOperationCompleted = AddressOf Me.OnObtenCategoriasDeBibliotecasOperationCompleted
            End If
            ' Sends an empty argument array, matching the blocking ObtenCategoriasDeBibliotecas.
            Me.InvokeAsync("ObtenCategoriasDeBibliotecas", New Object(-1) {}, Me.ObtenCategoriasDeBibliotecasOperationCompleted, userState)
        End Sub

        Private Sub OnObtenCategoriasDeBibliotecasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObtenCategoriasDeBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenCategoriasDeBibliotecasCompleted(Me, New ObtenCategoriasDeBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenLicenciasBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenLicenciasBibliotecas(ByVal CategoryId As Integer, ByVal LicenseId As Integer) As CLS_LibraryInfo()
            ' CategoryId comes before LicenseId in both the signature and the array, and the two
            ' must stay in step.
            Dim results() As Object = Me.Invoke("ObtenLicenciasBibliotecas", New Object() {CategoryId, LicenseId})
            Return CType(results(0),CLS_LibraryInfo())
        End Function

        Public Overloads Sub ObtenLicenciasBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer)
            Me.ObtenLicenciasBibliotecasAsync(CategoryId, LicenseId, Nothing)
        End Sub

        Public Overloads Sub ObtenLicenciasBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.ObtenLicenciasBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenLicenciasBibliotecasOperationCompleted = AddressOf Me.OnObtenLicenciasBibliotecasOperationCompleted
            End If
            ' The two integers are boxed into the array in the same order as the blocking call.
            Me.InvokeAsync("ObtenLicenciasBibliotecas", New Object() {CategoryId, LicenseId}, Me.ObtenLicenciasBibliotecasOperationCompleted, userState)
        End Sub

        Private Sub OnObtenLicenciasBibliotecasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObtenLicenciasBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenLicenciasBibliotecasCompleted(Me, New ObtenLicenciasBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ObtenProyectosBibliotecas", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ObtenProyectosBibliotecas(ByVal CategoryId As Integer, ByVal LicenseId As Integer) As CLS_ProjectInfo()
            ' Same two integer arguments as ObtenLicenciasBibliotecas, but the reply is an array
            ' of CLS_ProjectInfo; a Nothing reply comes back as Nothing.
            Dim results() As Object = Me.Invoke("ObtenProyectosBibliotecas", New Object() {CategoryId, LicenseId})
            Return CType(results(0),CLS_ProjectInfo())
        End Function

        Public Overloads Sub ObtenProyectosBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer)
            Me.ObtenProyectosBibliotecasAsync(CategoryId, LicenseId, Nothing)
        End Sub

        Public Overloads Sub ObtenProyectosBibliotecasAsync(ByVal CategoryId As Integer, ByVal LicenseId As Integer, ByVal userState As Object)
            If (Me.ObtenProyectosBibliotecasOperationCompleted Is Nothing) Then
                Me.ObtenProyectosBibliotecasOperationCompleted = AddressOf Me.OnObtenProyectosBibliotecasOperationCompleted
            End If
            ' Completion arrives through OnObtenProyectosBibliotecasOperationCompleted via the
            ' shared delegate field.
            Me.InvokeAsync("ObtenProyectosBibliotecas", New Object() {CategoryId, LicenseId}, Me.ObtenProyectosBibliotecasOperationCompleted, userState)
        End Sub

        Private Sub OnObtenProyectosBibliotecasOperationCompleted(ByVal arg As Object)
            If (Not (Me.ObtenProyectosBibliotecasCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ObtenProyectosBibliotecasCompleted(Me, New ObtenProyectosBibliotecasCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Forwards to the base class, which cancels the pending call started with this same
        ''' userState. Its completed event then reports Cancelled instead of a result.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri requires an absolute address. A relative or malformed string throws
            ' UriFormatException up to the constructor or Url setter that called this check. An
            ' address with no explicit port gets its scheme's default, such as 80 for http, which
            ' is below 1024 and so not local.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

End Namespace

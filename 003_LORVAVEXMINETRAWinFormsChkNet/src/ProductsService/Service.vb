' Acts as a SOAP-over-HTTP client for a products web service with five operations, each exposed
' both as a blocking call and as an event-based asynchronous call. Blocking methods pass their
' arguments to Invoke and cast the first element of the returned array; async methods hand the
' same arguments to InvokeAsync with a per-operation callback that raises a typed Completed event.
' Every operation carries the AuthSoapHdValue header, so callers set that property before calling.
' The constructor reads the endpoint from application settings, and the shadowed Url and
' UseDefaultCredentials properties share a flag so that default credentials enabled for a local
' endpoint are turned off again when the URL moves elsewhere.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ProductsService
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ServiceSoap", [Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the authentication header; each operation below names AuthSoapHdValue
        ''' in its SoapHeaderAttribute, so whatever is assigned here is serialized into the SOAP
        ''' header of every request.
        ''' </summary>
        Private authSoapHdValueField As AuthSoapHd
        
        ''' <summary>
        ''' Callbacks like this one start as Nothing and are created on the first async call of
        ''' their operation, then reused for later calls.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetProductosOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLastProductsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetInstalacionOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetHistorialVersionesOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True when the credential choice came from a caller (or the URL was not local at
        ''' construction); the Url setter only resets credentials while this is False.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            Me.Url = Global.LORVAVEX.MINETRA.WinForms.Chk_Net.My.MySettings.Default.CHK_NETWinForms_v5_1_ProductsService_Service
            ' For an endpoint the helper deems local, default Windows credentials are switched on
            ' but the flag stays False, marking that choice as automatic and revocable.
            If Me.IsLocalFileSystemWebService(Me.Url) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint leaves the base default untouched and locks the choice, so
                ' later Url changes never alter credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Property AuthSoapHdValue() As AuthSoapHd
            Get
                Return Me.authSoapHdValueField
            End Get
            Set
                Me.authSoapHdValueField = value
            End Set
        End Property
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: built with a local URL, so UseDefaultCredentials is True and the flag
                ' False; assigning a non-local URL turns credentials off, while assigning another
                ' local URL, or having set UseDefaultCredentials explicitly, leaves them as they
                ' are.
                If (Me.IsLocalFileSystemWebService(MyBase.Url) AndAlso (Me.useDefaultCredentialsSetExplicitly = false) AndAlso Not (Me.IsLocalFileSystemWebService(value))) Then
                    ' Writes MyBase directly so the flag is not set to True, unlike the shadowed
                    ' setter below.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Any caller assignment, even of the current value, stops the Url setter from
                ' changing credentials afterwards.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
        
        Public Event GetProductosCompleted As GetProductosCompletedEventHandler
        
        Public Event GetLastProductsCompleted As GetLastProductsCompletedEventHandler
        
        Public Event GetInstalacionCompleted As GetInstalacionCompletedEventHandler
        
        Public Event GetHistorialVersionesCompleted As GetHistorialVersionesCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HelloWorld", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty argument array because HelloWorld takes no parameters;
            ' element 0 of the result array holds the web method's return value.
            Dim results() As Object = Me.Invoke(af.ev(-1412505182), New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub
        
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            ' Lazy creation means the delegate is allocated once per proxy instance rather than
            ' once per call.
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            ' Returns at once; the base class later calls the cached callback with
            ' InvokeCompletedEventArgs carrying results, error, cancellation and the caller's
            ' userState.
            Me.InvokeAsync(af.ev(-1412505182), New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub
        
        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden field Visual Basic declares for the event; it
            ' is Nothing when no handler is attached, in which case the completion is dropped
            ' without building event args.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled are passed through unchanged, so handlers must check them
                ' before reading the result.
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetProductos", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetProductos(ByVal licencia As String, ByVal proyecto As Integer) As CLS_ProductoInfo()
            ' Array order must match the parameter order of the web method, since wrapped literal
            ' style serializes them as child elements in that order.
            Dim results() As Object = Me.Invoke(af.ev(-1412503261), New Object() {licencia, proyecto})
            ' Any deserialization or server fault surfaces as an exception from Invoke before this
            ' cast runs.
            Return CType(results(0),CLS_ProductoInfo())
        End Function
        
        Public Overloads Sub GetProductosAsync(ByVal licencia As String, ByVal proyecto As Integer)
            Me.GetProductosAsync(licencia, proyecto, Nothing)
        End Sub
        
        Public Overloads Sub GetProductosAsync(ByVal licencia As String, ByVal proyecto As Integer, ByVal userState As Object)
            If (Me.GetProductosOperationCompleted Is Nothing) Then
                Me.GetProductosOperationCompleted = AddressOf Me.OnGetProductosOperationCompleted
            End If
            Me.InvokeAsync(af.ev(-1412503261), New Object() {licencia, proyecto}, Me.GetProductosOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetProductosOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetProductosCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetProductosCompleted(Me, New GetProductosCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetLastProducts", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastProducts(ByVal licencia As String, ByVal proyecto As Integer) As CLS_ProductoInfo()
            ' Same argument shape as GetProductos but a different web method, sent under its own
            ' SOAP action.
            Dim results() As Object = Me.Invoke(af.ev(-1412503242), New Object() {licencia, proyecto})
            Return CType(results(0),CLS_ProductoInfo())
        End Function
        
        Public Overloads Sub GetLastProductsAsync(ByVal licencia As String, ByVal proyecto As Integer)
            Me.GetLastProductsAsync(licencia, proyecto, Nothing)
        End Sub
        
        Public Overloads Sub GetLastProductsAsync(ByVal licencia As String, ByVal proyecto As Integer, ByVal userState As Object)
            If (Me.GetLastProductsOperationCompleted Is Nothing) Then
                Me.GetLastProductsOperationCompleted = AddressOf Me.OnGetLastProductsOperationCompleted
            End If
            Me.InvokeAsync(af.ev(-1412503242), New Object() {licencia, proyecto}, Me.GetLastProductsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastProductsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLastProductsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastProductsCompleted(Me, New GetLastProductsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Attribute order differs from the other operations but the effect is the same: the auth
        ''' header is still sent.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetInstalacion", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue")>  _
        Public Function GetInstalacion(ByVal Producto As String, ByVal Version As String) As CLS_InstalacionInfo
            Dim results() As Object = Me.Invoke(af.ev(-1412503268), New Object() {Producto, Version})
            Return CType(results(0),CLS_InstalacionInfo)
        End Function
        
        Public Overloads Sub GetInstalacionAsync(ByVal Producto As String, ByVal Version As String)
            Me.GetInstalacionAsync(Producto, Version, Nothing)
        End Sub
        
        Public Overloads Sub GetInstalacionAsync(ByVal Producto As String, ByVal Version As String, ByVal userState As Object)
            If (Me.GetInstalacionOperationCompleted Is Nothing) Then
                Me.GetInstalacionOperationCompleted = AddressOf Me.OnGetInstalacionOperationCompleted
            End If
            Me.InvokeAsync(af.ev(-1412503268), New Object() {Producto, Version}, Me.GetInstalacionOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetInstalacionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetInstalacionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetInstalacionCompleted(Me, New GetInstalacionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapHeaderAttribute("AuthSoapHdValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetHistorialVersiones", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetHistorialVersiones(ByVal Producto As String, ByVal OldVersion As String, ByVal NewVersion As String) As CLS_VersionBoletinInfo()
            ' Three arguments in the order Producto, OldVersion, NewVersion, matching the
            ' signature; swapping the versions would send them to the wrong server parameters.
            Dim results() As Object = Me.Invoke(af.ev(-1412503199), New Object() {Producto, OldVersion, NewVersion})
            Return CType(results(0),CLS_VersionBoletinInfo())
        End Function
        
        Public Overloads Sub GetHistorialVersionesAsync(ByVal Producto As String, ByVal OldVersion As String, ByVal NewVersion As String)
            Me.GetHistorialVersionesAsync(Producto, OldVersion, NewVersion, Nothing)
        End Sub
        
        Public Overloads Sub GetHistorialVersionesAsync(ByVal Producto As String, ByVal OldVersion As String, ByVal NewVersion As String, ByVal userState As Object)
            If (Me.GetHistorialVersionesOperationCompleted Is Nothing) Then
                Me.GetHistorialVersionesOperationCompleted = AddressOf Me.OnGetHistorialVersionesOperationCompleted
            End If
            ' The userState given here is the key that CancelAsync uses to find this pending call.
            Me.InvokeAsync(af.ev(-1412503199), New Object() {Producto, OldVersion, NewVersion}, Me.GetHistorialVersionesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetHistorialVersionesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetHistorialVersionesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetHistorialVersionesCompleted(Me, New GetHistorialVersionesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending async call registered with the
        ''' same userState; its completion then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty string counts as not local, so the constructor and Url setter
            ' can test unset URLs without creating a Uri.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, and that exception
            ' propagates out of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are required: a port of 1024 or above and a host equal, ignoring
            ' case, to the string compared here; port 80 on the same host returns False.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, af.ev(-1412504802), System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            Else
                Return false
            End If
        End Function
    End Class
    
End Namespace

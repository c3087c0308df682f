' Defines the data exchanged with the products web service: an authentication SOAP header, the
' product, installation, file, rule and version-bulletin records carried as XML, and the
' completion results of five asynchronous calls. The records are plain property bags whose public
' read/write properties the XmlSerializer maps to elements in the service's namespace, so nothing
' here validates or computes anything. An installation record nests arrays of file records and
' rule records. The completion classes hand back these records, arrays of them, or a String
' through Result, and only after the error and cancellation checks pass.
Namespace ProductsService
    
    ''' <summary>
    ''' Inheriting SoapHeader lets this travel in the SOAP header of a call rather than as a
    ''' parameter; the namespace in the attributes must match the service's for the header to be
    ''' recognized.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Both credentials are held and serialized exactly as set; nothing here rejects empty or
        ''' Nothing values.
        ''' </summary>
        Private userNameField As String
        
        Private passwordField As String
        
        ''' <summary>
        ''' Stays Nothing unless the incoming header element carried attributes that no property
        ''' maps to.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Collects any attributes on the header element that match no member when it is read, and
        ''' writes them back when it is serialized, so unknown attributes survive a round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One file entry inside an installation's Archivos array; the XmlSerializer needs the implicit
    ''' public parameterless constructor and the public read/write properties to rebuild it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ArchivoInfo
        
        Private nombreField As String
        
        ''' <summary>
        ''' Version is a String, so nothing here orders or compares versions numerically.
        ''' </summary>
        Private versionField As String
        
        Public Property Nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set
                Me.nombreField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_InstalacionInfo
        
        Private productoField As String
        
        Private versionField As String
        
        ''' <summary>
        ''' Date is a value type: if the element is absent, the field keeps Date.MinValue rather
        ''' than Nothing.
        ''' </summary>
        Private fechaField As Date
        
        Private uRLDescargaField As String
        
        Private boletinField As String
        
        Private uRLBoletinField As String
        
        ''' <summary>
        ''' Archivos and Reglas serialize as wrapper elements with one child per item; an absent
        ''' wrapper leaves the array Nothing and an empty wrapper gives a zero-length array, so
        ''' callers must check before looping.
        ''' </summary>
        Private archivosField() As CLS_ArchivoInfo
        
        Private reglasField() As CLS_ReglaInfo
        
        Public Property Producto() As String
            Get
                Return Me.productoField
            End Get
            Set
                Me.productoField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' When Fecha is left unset, Date.MinValue is written out as a real date value, not
        ''' omitted.
        ''' </summary>
        Public Property Fecha() As Date
            Get
                Return Me.fechaField
            End Get
            Set
                Me.fechaField = value
            End Set
        End Property
        
        Public Property URLDescarga() As String
            Get
                Return Me.uRLDescargaField
            End Get
            Set
                Me.uRLDescargaField = value
            End Set
        End Property
        
        Public Property Boletin() As String
            Get
                Return Me.boletinField
            End Get
            Set
                Me.boletinField = value
            End Set
        End Property
        
        Public Property URLBoletin() As String
            Get
                Return Me.uRLBoletinField
            End Get
            Set
                Me.uRLBoletinField = value
            End Set
        End Property
        
        Public Property Archivos() As CLS_ArchivoInfo()
            Get
                Return Me.archivosField
            End Get
            Set
                Me.archivosField = value
            End Set
        End Property
        
        Public Property Reglas() As CLS_ReglaInfo()
            Get
                Return Me.reglasField
            End Get
            Set
                Me.reglasField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Product record returned in arrays by both GetProductos and GetLastProducts; every field is a
    ''' plain value with no checks.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_ProductoInfo
        
        Private nombreField As String
        
        Private versionField As String
        
        Private descripcionField As String
        
        Private uRLField As String
        
        ''' <summary>
        ''' The three Boolean flags default to False, both for a new object and when their elements
        ''' are missing from the XML.
        ''' </summary>
        Private automaticoField As Boolean
        
        Private aplicarReglasField As Boolean
        
        Private eXEField As String
        
        ''' <summary>
        ''' Image data kept as a String; nothing in this class decodes or checks it.
        ''' </summary>
        Private imageBase64Field As String
        
        Private bloqueadaField As Boolean
        
        Public Property Nombre() As String
            Get
                Return Me.nombreField
            End Get
            Set
                Me.nombreField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property Descripcion() As String
            Get
                Return Me.descripcionField
            End Get
            Set
                Me.descripcionField = value
            End Set
        End Property
        
        Public Property URL() As String
            Get
                Return Me.uRLField
            End Get
            Set
                Me.uRLField = value
            End Set
        End Property
        
        Public Property Automatico() As Boolean
            Get
                Return Me.automaticoField
            End Get
            Set
                Me.automaticoField = value
            End Set
        End Property
        
        Public Property AplicarReglas() As Boolean
            Get
                Return Me.aplicarReglasField
            End Get
            Set
                Me.aplicarReglasField = value
            End Set
        End Property
        
        Public Property EXE() As String
            Get
                Return Me.eXEField
            End Get
            Set
                Me.eXEField = value
            End Set
        End Property
        
        Public Property ImageBase64() As String
            Get
                Return Me.imageBase64Field
            End Get
            Set
                Me.imageBase64Field = value
            End Set
        End Property
        
        Public Property Bloqueada() As Boolean
            Get
                Return Me.bloqueadaField
            End Get
            Set
                Me.bloqueadaField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ReglaInfo
        
        ''' <summary>
        ''' Rule record held in an installation's Reglas array; Operador and Valor are free strings
        ''' and none of the fields are checked here.
        ''' </summary>
        Private operadorField As String
        
        Private valorField As String
        
        ''' <summary>
        ''' Integer value type, so a missing element reads as 0.
        ''' </summary>
        Private accionField As Integer
        
        Private parametrosField As String
        
        Public Property Operador() As String
            Get
                Return Me.operadorField
            End Get
            Set
                Me.operadorField = value
            End Set
        End Property
        
        Public Property Valor() As String
            Get
                Return Me.valorField
            End Get
            Set
                Me.valorField = value
            End Set
        End Property
        
        Public Property Accion() As Integer
            Get
                Return Me.accionField
            End Get
            Set
                Me.accionField = value
            End Set
        End Property
        
        Public Property Parametros() As String
            Get
                Return Me.parametrosField
            End Get
            Set
                Me.parametrosField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Version history entry returned in arrays by GetHistorialVersiones; it carries the same
    ''' bulletin fields as the installation record, but without its file and rule lists.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class CLS_VersionBoletinInfo
        
        Private versionField As String
        
        ''' <summary>
        ''' As in the installation record, an absent date leaves Date.MinValue.
        ''' </summary>
        Private fechaField As Date
        
        Private boletinField As String
        
        Private uRLBoletinField As String
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property Fecha() As Date
            Get
                Return Me.fechaField
            End Get
            Set
                Me.fechaField = value
            End Set
        End Property
        
        Public Property Boletin() As String
            Get
                Return Me.boletinField
            End Get
            Set
                Me.boletinField = value
            End Set
        End Property
        
        Public Property URLBoletin() As String
            Get
                Return Me.uRLBoletinField
            End Get
            Set
                Me.uRLBoletinField = value
            End Set
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetHistorialVersionesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can create these args; results is stored without
        ''' checks, and Result reads only its first element.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_VersionBoletinInfo()
            Get
                ' Rethrows first: the call's Error wrapped in a TargetInvocationException, or an
                ' InvalidOperationException after cancellation.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is cast straight to the array type; a Nothing element gives Nothing,
                ' and an object of another type throws InvalidCastException.
                Return CType(Me.results(0),CLS_VersionBoletinInfo())
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetInstalacionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_InstalacionInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to a class type succeeds, so a call that returned no
                ' installation yields Nothing here rather than an exception.
                Return CType(Me.results(0),CLS_InstalacionInfo)
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetLastProductsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProductoInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same array type as GetProductos below; the two differ only in which
                ' call produced the element.
                Return CType(Me.results(0),CLS_ProductoInfo())
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class GetProductosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Filled like the others: element 0 holds the product array and any further elements are
        ''' ignored.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_ProductoInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' The array is returned as held, so changes a handler makes to its items are seen
                ' by any other code reading the same args.
                Return CType(Me.results(0),CLS_ProductoInfo())
            End Get
        End Property
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' String result, read only after the error and cancellation checks.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element returns Nothing, so an empty reply is not distinguished from a
                ' missing one.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

Option Strict On
Option Explicit On


Namespace LicenseService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_CFDIInfo
        
        ''' <summary>
        ''' Because this string carries no IsNullable setting, XmlSerializer leaves the element out
        ''' when the value is Nothing, while an empty string is written as an empty element, so the
        ''' service can tell the two cases apart.
        ''' </summary>
        Private emisorRfcField As String
        
        ''' <summary>
        ''' Follows the same rule as emisorRfcField: Nothing is omitted from the message and "" is
        ''' sent as an empty element.
        ''' </summary>
        Private emisorRazonSocialField As String
        
        ''' <summary>
        ''' The receptor pair mirrors the emisor pair field for field. Nothing in this class checks
        ''' that the two Rfc values differ or that either one is filled in.
        ''' </summary>
        Private receptorRfcField As String
        
        ''' <summary>
        ''' Like the other strings, this can be left as Nothing, and the element then simply does
        ''' not appear in the serialized object.
        ''' </summary>
        Private receptorRazonSocialField As String
        
        ''' <summary>
        ''' Serie and Folio are kept in separate members. Nothing here joins them into one
        ''' identifier, so any combining happens wherever they are read.
        ''' </summary>
        Private serieField As String
        
        ''' <summary>
        ''' Folio is an Integer, so a folio above 2,147,483,647 cannot be carried. Because it is not
        ''' nullable, a folio that was never set is sent as 0 rather than left out.
        ''' </summary>
        Private folioField As Integer
        
        ''' <summary>
        ''' This is a free string with no check against a fixed set of values, so any text,
        ''' including an empty one, reaches the service unchanged.
        ''' </summary>
        Private tipoComprobanteField As String
        
        ''' <summary>
        ''' Date is a value type, so an unset stamp date is sent as DateTime.MinValue and not
        ''' omitted. XmlSerializer writes the offset according to the value's Kind: Local adds the
        ''' machine offset, Utc adds "Z", and Unspecified adds nothing.
        ''' </summary>
        Private fechaTimbradoField As Date
        
        ''' <summary>
        ''' The UUID is held as a String and not as a Guid, so its format is never checked here. A
        ''' value of any length or shape is accepted and sent as it is.
        ''' </summary>
        Private uUIDField As String
        
        ''' <summary>
        ''' The three amounts default to 0, and nothing here ties them together. For example,
        ''' Subtotal 100 and Iva 16 only match Total 116 if the caller sets all three consistently.
        ''' </summary>
        Private subtotalField As Decimal
        
        ''' <summary>
        ''' XmlSerializer writes Decimal values in culture-invariant form, so 16.5 goes out as
        ''' "16.5" even on a machine whose culture uses a comma as the decimal separator.
        ''' </summary>
        Private ivaField As Decimal
        
        Private totalField As Decimal
        
        ''' <summary>
        ''' The invoice XML travels as plain string content. The serializer escapes its markup, so
        ''' "&lt;" is sent as "&amp;lt;" inside one element and is not nested XML.
        ''' </summary>
        Private cFDXMLField As String
        
        ''' <summary>
        ''' These ids are Long, while CLS_LibraryInfo.Id and CLS_ProjectInfo.Id are Integer. Under
        ''' Option Strict, moving a value between them needs an explicit conversion, which overflows
        ''' above 2,147,483,647.
        ''' </summary>
        Private idLicenciaField As Long
        
        ''' <summary>
        ''' Like IdLicencia, this is a Long that defaults to 0 when never assigned, and it is always
        ''' written because a value type cannot be omitted.
        ''' </summary>
        Private idProyectoField As Long
        
        ''' <summary>
        ''' XmlSerializer maps only public properties that have both Get and Set, so removing either
        ''' accessor silently drops the member from the serialized object.
        ''' </summary>
        Public Property EmisorRfc() As String
            Get
                ' The getter returns the stored field directly, with no copy and no check, so a
                ' value read before it is set is Nothing.
                Return Me.emisorRfcField
            End Get
            Set
                ' The setter accepts any value, including Nothing and "". As noted for the field,
                ' those two serialize differently: the first is omitted and the second becomes an
                ' empty element.
                Me.emisorRfcField = Value
            End Set
        End Property
        
        Public Property EmisorRazonSocial() As String
            Get
                Return Me.emisorRazonSocialField
            End Get
            Set
                Me.emisorRazonSocialField = Value
            End Set
        End Property
        
        Public Property ReceptorRfc() As String
            Get
                Return Me.receptorRfcField
            End Get
            Set
                Me.receptorRfcField = Value
            End Set
        End Property
        
        Public Property ReceptorRazonSocial() As String
            Get
                Return Me.receptorRazonSocialField
            End Get
            Set
                Me.receptorRazonSocialField = Value
            End Set
        End Property
        
        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = Value
            End Set
        End Property
        
        ''' <summary>
        ''' Negative numbers and 0 are accepted here. A folio of 0 cannot be told apart from a folio
        ''' that was never assigned.
        ''' </summary>
        Public Property Folio() As Integer
            Get
                Return Me.folioField
            End Get
            Set
                ' The value is stored with no range check, so any Integer, including
                ' Integer.MinValue, is serialized as given.
                Me.folioField = Value
            End Set
        End Property
        
        Public Property TipoComprobante() As String
            Get
                Return Me.tipoComprobanteField
            End Get
            Set
                Me.tipoComprobanteField = Value
            End Set
        End Property
        
        ''' <summary>
        ''' The Date is returned with the Kind it was set with, so reading and writing it back keeps
        ''' the same serialized offset.
        ''' </summary>
        Public Property FechaTimbrado() As Date
            Get
                Return Me.fechaTimbradoField
            End Get
            Set
                ' The Kind of Value is stored unchanged. For example, DateTime.Now stores Local
                ' and is sent with the machine offset, while DateTime.UtcNow stores Utc and is
                ' sent with "Z".
                Me.fechaTimbradoField = Value
            End Set
        End Property
        
        Public Property UUID() As String
            Get
                Return Me.uUIDField
            End Get
            Set
                ' A UUID set to "" serializes as an empty element, while Nothing leaves the
                ' element out.
                Me.uUIDField = Value
            End Set
        End Property
        
        Public Property Subtotal() As Decimal
            Get
                Return Me.subtotalField
            End Get
            Set
                Me.subtotalField = Value
            End Set
        End Property
        
        Public Property Iva() As Decimal
            Get
                Return Me.ivaField
            End Get
            Set
                ' Setting Iva does not update Total or Subtotal; each amount is stored on its own.
                Me.ivaField = Value
            End Set
        End Property
        
        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = Value
            End Set
        End Property
        
        Public Property CFDXML() As String
            Get
                Return Me.cFDXMLField
            End Get
            Set
                ' Any string is kept as is, including text that is not well-formed markup, since
                ' it is sent only as element content.
                Me.cFDXMLField = Value
            End Set
        End Property
        
        Public Property IdLicencia() As Long
            Get
                Return Me.idLicenciaField
            End Get
            Set
                ' A negative Long is accepted. No range is enforced here.
                Me.idLicenciaField = Value
            End Set
        End Property
        
        Public Property IdProyecto() As Long
            Get
                Return Me.idProyectoField
            End Get
            Set
                Me.idProyectoField = Value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_LibraryInfo
        
        ''' <summary>
        ''' Library entry mapped by XmlSerializer in the same way as the invoice object. Id is not
        ''' nullable, so an id that was never set reads as 0.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' A Nothing name is omitted when serialized, and an empty name is sent as an empty
        ''' element.
        ''' </summary>
        Private nameField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' XmlSerializer reads and writes Id through this pair of accessors, so both must stay
        ''' public for the member to be mapped.
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = Value
            End Set
        End Property
        
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                ' The name is stored as given. Duplicate names across entries are not detected in
                ' this class.
                Me.nameField = Value
            End Set
        End Property
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                ' Nothing and "" are both accepted and serialize differently, as with the other
                ' string members.
                Me.descriptionField = Value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Partial Public Class CLS_ProjectInfo
        
        ''' <summary>
        ''' Project entry mapped by XmlSerializer. Price is Decimal, so amounts keep exact base-10
        ''' cents with no binary rounding.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' The project name follows the same omit-on-Nothing rule as the library entry's name.
        ''' </summary>
        Private nameField As String
        
        ''' <summary>
        ''' An unset price reads as 0, so a project priced at 0 looks the same as one whose price
        ''' was never assigned.
        ''' </summary>
        Private priceField As Decimal
        
        ''' <summary>
        ''' The comment is optional text. A Nothing value leaves the element out of the message.
        ''' </summary>
        Private commentField As String
        
        ''' <summary>
        ''' The Integer Id defaults to 0. Assigning a Long id from CLS_CFDIInfo here needs an
        ''' explicit conversion under Option Strict.
        ''' </summary>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = Value
            End Set
        End Property
        
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = Value
            End Set
        End Property
        
        Public Property Price() As Decimal
            Get
                Return Me.priceField
            End Get
            Set
                ' Negative prices are accepted. No range check is made before the value is stored.
                Me.priceField = Value
            End Set
        End Property
        
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = Value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class CreateProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values returned by the asynchronous call. The method's return value is at
        ''' index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly, the proxy's completion path,
        ''' creates these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor keeps exception, cancelled and userState, which later drive
            ' Error, Cancelled, UserState and the check in RaiseExceptionIfNecessary.
            MyBase.New(exception, cancelled, userState)
            ' The array reference is kept and not copied, so later changes to the caller's array
            ' show through Result.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws before any result is read. When the call failed, it throws a
                ' TargetInvocationException wrapping Error. When the call was cancelled, it throws
                ' an InvalidOperationException. Handlers should test Error and Cancelled before
                ' touching Result.
                Me.RaiseExceptionIfNecessary
                ' Option Strict forces this explicit conversion from Object. An element of another
                ' type throws InvalidCastException here.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class DeleteProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with the Boolean outcome at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The exception and cancel flag passed here decide whether Result throws or returns a
        ''' value.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same pattern as above, with a Boolean return at index 0.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                ' On a failed or cancelled call this throws before index 0 is touched, so Result
                ' never returns a stale or default value in those cases.
                Me.RaiseExceptionIfNecessary
                ' In Visual Basic, CType of Nothing to Boolean yields False, so a missing element
                ' reads as False, the same as a real False answer.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ExisteCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with the Boolean answer at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Construction only stores the values. No check is made that results has at least one
        ''' element.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Reading Result on a cancelled call throws, so handlers should check Cancelled
                ' first.
                Me.RaiseExceptionIfNecessary
                ' If results is an empty array, this throws IndexOutOfRangeException. If results
                ' is Nothing, it throws NullReferenceException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetClientTableForLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a DataTable at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept by reference, as in the other argument types.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' DataTable is a reference type, so a Nothing at index 0 comes back as Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' The throw happens before the cast, so a failed call never reaches the DataTable
                ' conversion.
                Me.RaiseExceptionIfNecessary
                ' The cast is a reference conversion, so every read returns the same DataTable
                ' instance, and rows changed by one handler are seen by any other that reads
                ' Result.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetProjectAllInfoTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a DataTable at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' It is created only through the Friend constructor, from the completion values.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' This must run first, so that Error and Cancelled are honoured before the table
                ' is handed out.
                Me.RaiseExceptionIfNecessary
                ' An object that is not a DataTable throws InvalidCastException, and Nothing
                ' passes through as Nothing.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetProjectDatabaseUsesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with an Integer count or result at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the base state and the array reference without checking them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Integer
            Get
                ' A failed call surfaces here as an exception rather than as a 0 result.
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to Integer gives 0, so an absent value and a real 0 both come
                ' back as 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetProjectTableForSerialCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a DataTable at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept as passed, so index 0 is whatever the completion path placed there.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' Test Error and Cancelled before reading, or this throws.
                Me.RaiseExceptionIfNecessary
                ' The returned table is the one stored in the array and not a copy.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class GetSerialTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a DataTable at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The stored state is read-only after construction, since no member here changes it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                ' This throws for failure or cancellation before the table is returned.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element returns Nothing, so check it before reading Rows or Columns.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a String at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only the base state and the array reference are stored.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' The exception check runs before any conversion of the stored value.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element returns Nothing rather than an empty string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ObtenCategoriasDeBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a CLS_LibraryInfo array at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' As with the other argument types, the results array is kept by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The array comes back as sent. A Nothing at index 0 yields Nothing, so check for it
        ''' before iterating.
        ''' </summary>
        Public ReadOnly Property Result() As CLS_LibraryInfo()
            Get
                ' The array is returned only when the call neither failed nor was cancelled.
                Me.RaiseExceptionIfNecessary
                ' Each read returns the same array instance, so edits to its elements persist
                ' between reads of Result.
                Return CType(Me.results(0),CLS_LibraryInfo())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ObtenLicenciasBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a CLS_LibraryInfo array at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the completion state without validating it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CLS_LibraryInfo()
            Get
                ' Error and Cancelled are checked here first, as in every Result of this file.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element returns Nothing, and an empty array returns an array of length
                ' 0, so both cases need handling.
                Return CType(Me.results(0),CLS_LibraryInfo())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class ObtenProyectosBibliotecasCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a CLS_ProjectInfo array at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Keeps the exception, cancel flag and user state for the base class.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same pattern, returning project entries. A Nothing array passes through unchanged.
        ''' </summary>
        Public ReadOnly Property Result() As CLS_ProjectInfo()
            Get
                ' This throws on failure or cancellation before the array is returned.
                Me.RaiseExceptionIfNecessary
                ' The elements are the same CLS_ProjectInfo objects held in the stored array, so
                ' changing a Price through one read is visible on the next.
                Return CType(Me.results(0),CLS_ProjectInfo())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class PuedeTibrarCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a String at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Nothing is checked here. A missing element shows up only when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' String return. Nothing passes through, so an empty result and a missing result must be
        ''' told apart by the caller.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' The exception check comes first, so a failed call never yields a String.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class RecuperaCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with a String at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept by reference, as in the other argument types.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' This throws on a failed or cancelled call before the stored text is read.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element gives Nothing, while an empty string gives "". The two differ
                ' for the caller.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class RegisterCFDICompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This holds the completion values, with the Boolean outcome at index 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the base state and the array reference without checking them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' This throws before conversion when the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element reads as False here, so a missing result looks the same as a
                ' negative one.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace

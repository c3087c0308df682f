' Defines the XML-serialized data shapes exchanged with a SOAP web service, plus one
' completion-event class for each asynchronous call. The CLS_ classes and the AuthSoapHd header
' are plain property bags in which each public property reads and writes one private field. The
' XmlSerializer maps each property to an element of the same name in the namespace set by XmlType.
' Each CompletedEventArgs class is built from the call's result array, error, cancellation flag
' and caller state. Its Result property rethrows a stored failure and otherwise casts element 0 to
' the operation's return type, so GetLicense and CreateDemoLicense both yield a CLS_LicenseInfo.
Namespace LicenseService2012
    
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=false)>  _
    Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Because it inherits SoapHeader, an instance can travel in the SOAP envelope's header
        ''' section rather than in the body. UserName and Password are stored exactly as given, with
        ''' no length or content checks, and a Nothing value is left out of the serialized header.
        ''' </summary>
        Private userNameField As String
        
        Private passwordField As String
        
        ''' <summary>
        ''' Receives any XML attributes on the header element that match no property, so they
        ''' survive deserialization and are written back on the next serialization instead of being
        ''' dropped. It is Nothing on a freshly created instance.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                ' The array is kept by reference, so changing its items after assignment changes
                ' what is serialized.
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_ClientInfo
        
        ''' <summary>
        ''' Client record as exchanged with the service, and the type a GetLicenseOwner completion
        ''' yields. Value-type fields start at their defaults, so an Id of 0 can mean the element
        ''' was absent from the response rather than being a real value.
        ''' </summary>
        Private idField As Integer
        
        Private codeField As String
        
        Private nameField As String
        
        Private addressField As String
        
        Private emailField As String
        
        Private passwordField As String
        
        Private commentsField As String
        
        ''' <summary>
        ''' Date has no null state here, so a missing CreationDate element leaves Date.MinValue and
        ''' callers that must tell "not set" apart have to compare against it.
        ''' </summary>
        Private creationDateField As Date
        
        ''' <summary>
        ''' A 32-bit Integer like Id, ranging from -2,147,483,648 to 2,147,483,647. As with Id, 0 is
        ''' also what a missing element leaves behind.
        ''' </summary>
        Private parentIdField As Integer
        
        ''' <summary>
        ''' Shares its type with CLS_LicenseInfo.ClientType, so a change to that type affects both
        ''' records.
        ''' </summary>
        Private clientTypeField As eClientType
        
        Private phoneNumberField As String
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                ' Setters in this class store the value as is, with no trimming, validation or
                ' null check. Assigning Nothing makes the serializer omit the element, while an
                ' empty string is written as an empty element.
                Me.codeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                ' No format check is made on the address text; whatever string is assigned is sent
                ' and returned unchanged.
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comments() As String
            Get
                Return Me.commentsField
            End Get
            Set
                Me.commentsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                ' Keeps the Kind of the assigned Date. The XmlSerializer writes Utc values with a
                ' Z suffix, Local values with an offset, and Unspecified values with neither.
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ParentId() As Integer
            Get
                Return Me.parentIdField
            End Get
            Set
                Me.parentIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PhoneNumber() As String
            Get
                Return Me.phoneNumberField
            End Get
            Set
                Me.phoneNumberField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_FoliosControlInfo
        
        ''' <summary>
        ''' Record made of an Integer id, several Single-valued numbers and free-text strings. Every
        ''' property passes straight through to its field, and none is checked against another.
        ''' </summary>
        Private idField As Integer
        
        ''' <summary>
        ''' IdLicencia, IdProducto and OrderId are Single, a 32-bit float with 24 bits of precision.
        ''' Whole numbers up to 16,777,216 round-trip exactly, but 16,777,217 reads back as
        ''' 16,777,216, so equality tests against Integer ids hold only within that range.
        ''' </summary>
        Private idLicenciaField As Single
        
        Private idProductoField As Single
        
        ''' <summary>
        ''' Cargo and Credito also keep only about seven significant digits. For example, 1234567.89
        ''' is stored as 1234567.875, and adding many such values in Single accumulates that
        ''' rounding.
        ''' </summary>
        Private cargoField As Single
        
        Private creditoField As Single
        
        ''' <summary>
        ''' The string fields here have no client-side length limit. Nothing makes the element
        ''' disappear from the XML, whereas an empty string is still written.
        ''' </summary>
        Private referenciaField As String
        
        Private origenField As String
        
        Private usrMovimientoField As String
        
        Private orderIdField As Single
        
        Private descLicenciaField As String
        
        Private descProductoField As String
        
        '''<remarks/>
        Public Property id() As Integer
            Get
                ' The property name id is lower case, unlike the rest of the class. XML element
                ' names are case-sensitive, so renaming it to Id would stop it matching an
                ' incoming id element.
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IdLicencia() As Single
            Get
                Return Me.idLicenciaField
            End Get
            Set
                Me.idLicenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IdProducto() As Single
            Get
                Return Me.idProductoField
            End Get
            Set
                Me.idProductoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Cargo() As Single
            Get
                Return Me.cargoField
            End Get
            Set
                Me.cargoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Credito() As Single
            Get
                Return Me.creditoField
            End Get
            Set
                Me.creditoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Referencia() As String
            Get
                Return Me.referenciaField
            End Get
            Set
                Me.referenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Origen() As String
            Get
                Return Me.origenField
            End Get
            Set
                Me.origenField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UsrMovimiento() As String
            Get
                Return Me.usrMovimientoField
            End Get
            Set
                Me.usrMovimientoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property OrderId() As Single
            Get
                Return Me.orderIdField
            End Get
            Set
                ' An Integer assigned here converts implicitly to Single, subject to the precision
                ' limit described on the field.
                Me.orderIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DescLicencia() As String
            Get
                Return Me.descLicenciaField
            End Get
            Set
                Me.descLicenciaField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DescProducto() As String
            Get
                Return Me.descProductoField
            End Get
            Set
                Me.descProductoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_LicenseInfo
        
        ''' <summary>
        ''' License record returned through GetLicense and CreateDemoLicense completions. It carries
        ''' dates, limits, flags and key strings, and no property cross-checks another, so for
        ''' example an ExpirationDate earlier than CreationDate raises no error on this side.
        ''' </summary>
        Private idField As Integer
        
        Private serialKeyField As String
        
        Private clientIdField As Integer
        
        Private creationDateField As Date
        
        ''' <summary>
        ''' CreationDate, ExpirationDate and VerificationDate are serialized as xsd:dateTime text. A
        ''' missing element leaves Date.MinValue, so a test such as ExpirationDate &lt; Now treats
        ''' an absent date as already past.
        ''' </summary>
        Private expirationDateField As Date
        
        ''' <summary>
        ''' MaximumProjects and MaximumUsers are plain Integers that accept any value, including
        ''' negatives. Zero is both a possible limit and what a missing element leaves.
        ''' </summary>
        Private maximumProjectsField As Integer
        
        Private maximumUsersField As Integer
        
        Private statusField As eStatus
        
        Private verificationDateField As Date
        
        Private licenseTypeField As eType
        
        Private licenseKeyField As String
        
        ''' <summary>
        ''' Defaults to False, so a response that omits this element reads the same as one that says
        ''' the license has been used.
        ''' </summary>
        Private hasNeverBeenUsedField As Boolean
        
        Private securityCodeField As String
        
        Private emailField As String
        
        Private secretQuestionField As String
        
        Private secretAnswerField As String
        
        ''' <summary>
        ''' IsLibrary and LibraryName are independent: setting IsLibrary to False does not clear
        ''' LibraryName, and setting LibraryName does not turn IsLibrary on.
        ''' </summary>
        Private isLibraryField As Boolean
        
        Private libraryNameField As String
        
        Private commentField As String
        
        ''' <summary>
        ''' IsMaster also defaults to False when its element is absent.
        ''' </summary>
        Private isMasterField As Boolean
        
        ''' <summary>
        ''' Uses the same type as CLS_ClientInfo.ClientType. The value is copied in from the
        ''' response and is not derived from ClientId.
        ''' </summary>
        Private clientTypeField As eClientType
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                ' SerialKey is a string here as it is on CLS_ProjectInfo and
                ' CLS_SatelliteSerialKeyInfo. No code in these classes keeps those values
                ' consistent with one another.
                Me.serialKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaximumProjects() As Integer
            Get
                Return Me.maximumProjectsField
            End Get
            Set
                Me.maximumProjectsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MaximumUsers() As Integer
            Get
                Return Me.maximumUsersField
            End Get
            Set
                Me.maximumUsersField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Status() As eStatus
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property VerificationDate() As Date
            Get
                Return Me.verificationDateField
            End Get
            Set
                Me.verificationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseType() As eType
            Get
                Return Me.licenseTypeField
            End Get
            Set
                Me.licenseTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseKey() As String
            Get
                Return Me.licenseKeyField
            End Get
            Set
                ' Stored verbatim; comparing it to user input depends on whatever String
                ' comparison the caller chooses, and ordinal comparison is case-sensitive.
                Me.licenseKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property HasNeverBeenUsed() As Boolean
            Get
                Return Me.hasNeverBeenUsedField
            End Get
            Set
                Me.hasNeverBeenUsedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecurityCode() As String
            Get
                Return Me.securityCodeField
            End Get
            Set
                Me.securityCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecretQuestion() As String
            Get
                Return Me.secretQuestionField
            End Get
            Set
                Me.secretQuestionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SecretAnswer() As String
            Get
                Return Me.secretAnswerField
            End Get
            Set
                Me.secretAnswerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsLibrary() As Boolean
            Get
                Return Me.isLibraryField
            End Get
            Set
                Me.isLibraryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
                Me.libraryNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsMaster() As Boolean
            Get
                Return Me.isMasterField
            End Get
            Set
                Me.isMasterField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientType() As eClientType
            Get
                Return Me.clientTypeField
            End Get
            Set
                Me.clientTypeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_ProjectInfo
        
        ''' <summary>
        ''' Project record returned by GetProject and GetProjectByCode, and as an array by
        ''' GetProjects. It bundles three parallel groups of connection strings with the prefixes
        ''' Password, Estuder and Ebook, each holding a server, database, user and password value.
        ''' The groups are independent, so setting one never touches another.
        ''' </summary>
        Private idField As Integer
        
        Private clientIdField As Integer
        
        Private passwordServerField As String
        
        Private estuderServerField As String
        
        Private ebookServerField As String
        
        Private passwordDatabaseField As String
        
        ''' <summary>
        ''' The property name EstuderDatabsase is also its XML element name, so any rename changes
        ''' which element the serializer reads and writes.
        ''' </summary>
        Private estuderDatabsaseField As String
        
        Private ebookDatabaseField As String
        
        Private passwordUserField As String
        
        Private estuderUserField As String
        
        Private ebookUserField As String
        
        Private passwordPasswordField As String
        
        Private estuderPasswordField As String
        
        Private ebookPasswordField As String
        
        ''' <summary>
        ''' ConfigurationName also appears on CLS_ProjectTellMeInfo, but no link between the two
        ''' records is kept here.
        ''' </summary>
        Private configurationNameField As String
        
        Private creationDateField As Date
        
        ''' <summary>
        ''' Holds an Integer id; nothing in this class checks it against any other record.
        ''' </summary>
        Private licenseIdField As Integer
        
        Private commentField As String
        
        Private projectCodeField As String
        
        Private libraryCategoryField As Integer
        
        ''' <summary>
        ''' LibraryPrice is a Decimal, which keeps base-10 amounts exact: 0.1 + 0.2 equals 0.3 in
        ''' Decimal, unlike in Single or Double. It defaults to 0 when the element is missing.
        ''' </summary>
        Private libraryPriceField As Decimal
        
        Private libraryNameField As String
        
        ''' <summary>
        ''' ProductVersion is kept as text, so ordering versions by string comparison puts "10.0"
        ''' before "9.0". Parse it before comparing.
        ''' </summary>
        Private productVersionField As String
        
        ''' <summary>
        ''' A String kept separately from the Integer LicenseId; setting one does not update the
        ''' other.
        ''' </summary>
        Private licenseObjectIdField As String
        
        Private serialKeyField As String
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ClientId() As Integer
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordServer() As String
            Get
                Return Me.passwordServerField
            End Get
            Set
                ' Every setter in this class stores the value alone, so an instance can hold a
                ' server without a database or user, and nothing complains until the values are
                ' used.
                Me.passwordServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderServer() As String
            Get
                Return Me.estuderServerField
            End Get
            Set
                Me.estuderServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookServer() As String
            Get
                Return Me.ebookServerField
            End Get
            Set
                Me.ebookServerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordDatabase() As String
            Get
                Return Me.passwordDatabaseField
            End Get
            Set
                Me.passwordDatabaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderDatabsase() As String
            Get
                ' Reads the field behind the property of the same unusual spelling; both must be
                ' renamed together or the property returns another field's value.
                Return Me.estuderDatabsaseField
            End Get
            Set
                Me.estuderDatabsaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookDatabase() As String
            Get
                Return Me.ebookDatabaseField
            End Get
            Set
                Me.ebookDatabaseField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordUser() As String
            Get
                Return Me.passwordUserField
            End Get
            Set
                Me.passwordUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderUser() As String
            Get
                Return Me.estuderUserField
            End Get
            Set
                Me.estuderUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookUser() As String
            Get
                Return Me.ebookUserField
            End Get
            Set
                Me.ebookUserField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PasswordPassword() As String
            Get
                Return Me.passwordPasswordField
            End Get
            Set
                Me.passwordPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EstuderPassword() As String
            Get
                Return Me.estuderPasswordField
            End Get
            Set
                Me.estuderPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property EbookPassword() As String
            Get
                Return Me.ebookPasswordField
            End Get
            Set
                Me.ebookPasswordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
                Me.configurationNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseId() As Integer
            Get
                Return Me.licenseIdField
            End Get
            Set
                Me.licenseIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProjectCode() As String
            Get
                Return Me.projectCodeField
            End Get
            Set
                Me.projectCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryCategory() As Integer
            Get
                Return Me.libraryCategoryField
            End Get
            Set
                Me.libraryCategoryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryPrice() As Decimal
            Get
                Return Me.libraryPriceField
            End Get
            Set
                ' Any Decimal is accepted, including negative amounts and up to 28 decimal places;
                ' no rounding to currency precision is applied here.
                Me.libraryPriceField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LibraryName() As String
            Get
                Return Me.libraryNameField
            End Get
            Set
                Me.libraryNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ProductVersion() As String
            Get
                Return Me.productVersionField
            End Get
            Set
                Me.productVersionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseObjectId() As String
            Get
                Return Me.licenseObjectIdField
            End Get
            Set
                Me.licenseObjectIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_ProjectTellMeInfo
        
        ''' <summary>
        ''' Small record of an Integer Id, a ConfigurationName and a Url. The Url is stored as plain
        ''' text and is not parsed or validated, so a malformed value only fails once some caller
        ''' tries to use it.
        ''' </summary>
        Private idField As Integer
        
        Private configurationNameField As String
        
        Private urlField As String
        
        '''<remarks/>
        Public Property Id() As Integer
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ConfigurationName() As String
            Get
                Return Me.configurationNameField
            End Get
            Set
                Me.configurationNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                ' Accepts Nothing, which omits the Url element when serialized.
                Me.urlField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_SatelliteInfo
        
        ''' <summary>
        ''' Unlike most records here, it has no Integer Id. Its first field is the string
        ''' ProgramCode, which CLS_SatelliteSerialKeyInfo also carries.
        ''' </summary>
        Private programCodeField As String
        
        Private descriptionField As String
        
        Private creationDateField As Date
        
        ''' <summary>
        ''' Defaults to False, so a response without an IsActive element reads as inactive.
        ''' </summary>
        Private isActiveField As Boolean
        
        Private urlTrainingVideoField As String
        
        ''' <summary>
        ''' TrainingProject is an Integer while TrainingProjectVersion is text, so ordering by
        ''' version needs parsing, as with CLS_ProjectInfo.ProductVersion.
        ''' </summary>
        Private trainingProjectField As Integer
        
        Private trainingProjectVersionField As String
        
        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UrlTrainingVideo() As String
            Get
                ' Returned as stored; an empty string and Nothing are distinct values a caller may
                ' need to treat alike.
                Return Me.urlTrainingVideoField
            End Get
            Set
                Me.urlTrainingVideoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TrainingProject() As Integer
            Get
                Return Me.trainingProjectField
            End Get
            Set
                Me.trainingProjectField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TrainingProjectVersion() As String
            Get
                Return Me.trainingProjectVersionField
            End Get
            Set
                Me.trainingProjectVersionField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_SatelliteSerialKeyInfo
        
        ''' <summary>
        ''' Serial-key record returned singly by GetSatelliteSerialKey and as an array by
        ''' GetProjectSerialKey. IsActive, IsDelivered and ExpirationDate are stored independently,
        ''' and IsActive is never derived from the expiration date.
        ''' </summary>
        Private programCodeField As String
        
        Private serialKeyField As String
        
        Private creationDateField As Date
        
        Private isActiveField As Boolean
        
        ''' <summary>
        ''' A missing ExpirationDate leaves Date.MinValue, which any "is it past" comparison treats
        ''' as expired.
        ''' </summary>
        Private expirationDateField As Date
        
        Private saleCodeField As String
        
        ''' <summary>
        ''' SaleQuantity is a Double: whole counts up to 9,007,199,254,740,992 are exact, while
        ''' fractions such as 0.1 are approximations.
        ''' </summary>
        Private saleQuantityField As Double
        
        ''' <summary>
        ''' IsDelivered defaults to False when the element is absent.
        ''' </summary>
        Private isDeliveredField As Boolean
        
        '''<remarks/>
        Public Property ProgramCode() As String
            Get
                Return Me.programCodeField
            End Get
            Set
                Me.programCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CreationDate() As Date
            Get
                Return Me.creationDateField
            End Get
            Set
                Me.creationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsActive() As Boolean
            Get
                Return Me.isActiveField
            End Get
            Set
                Me.isActiveField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExpirationDate() As Date
            Get
                Return Me.expirationDateField
            End Get
            Set
                Me.expirationDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SaleCode() As String
            Get
                Return Me.saleCodeField
            End Get
            Set
                Me.saleCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SaleQuantity() As Double
            Get
                Return Me.saleQuantityField
            End Get
            Set
                Me.saleQuantityField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsDelivered() As Boolean
            Get
                Return Me.isDeliveredField
            End Get
            Set
                Me.isDeliveredField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CLS_ServerInfo
        
        ''' <summary>
        ''' Connection details returned by GetMinetraConnectionInfo. All three values are plain
        ''' strings, and a missing one reads as Nothing.
        ''' </summary>
        Private serverField As String
        
        ''' <summary>
        ''' Each of the three properties is set on its own, so a partly filled instance, such as one
        ''' with a Server but no UserName, is possible.
        ''' </summary>
        Private userNameField As String
        
        Private passwordField As String
        
        '''<remarks/>
        Public Property Server() As String
            Get
                Return Me.serverField
            End Get
            Set
                Me.serverField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CanCreateNewProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 holds the call's return value; any further elements are never read by this
        ''' class.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Declared Friend, so only code in this assembly creates these objects. The base class
        ''' stores the error, the cancellation flag and the caller's userState, which come back as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            ' Nothing is read from the array yet, so an empty array only causes an
            ' IndexOutOfRangeException when Result is read.
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws a TargetInvocationException wrapping Error if one was stored, otherwise
                ' an InvalidOperationException if Cancelled is True. Result is therefore reachable
                ' only after a successful call.
                Me.RaiseExceptionIfNecessary
                ' Uses Visual Basic conversion: a boxed Boolean unboxes, Nothing gives False and a
                ' nonzero number gives True, so a false answer cannot be told apart from an empty
                ' element.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CreateDemoLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            ' The array is stored, not validated; a Nothing array is accepted here and fails later
            ' with a NullReferenceException when Result is read.
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_LicenseInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' For a class type, the cast succeeds only on a CLS_LicenseInfo or on Nothing. Any
                ' other object raises InvalidCastException, and Nothing passes through, so the
                ' returned license may be Nothing.
                Return CType(Me.results(0),CLS_LicenseInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CreateProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            ' The constructor does no work beyond storing its inputs, so a failed call still
            ' produces a complete object whose Result throws when read.
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Under Visual Basic rules, Nothing converts to 0 and a boxed Double 2.5 rounds to
                ' the even integer 2. A result of 0 may therefore also come from an empty element.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class CreateTrainingProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Converts with the same rules as CreateProject's result. A value outside the
                ' Integer range, such as 3,000,000,000 held as a Long, raises OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class DeleteProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType from Object also parses the strings "True" and "False"; any other text
                ' raises InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class ExistsRFCCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' A numeric string such as "42" converts to 42, while non-numeric text raises
                ' InvalidCastException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetMinetraConnectionInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ServerInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same instance that is held in the array. A handler that changes its
                ' Server, UserName or Password changes it for every later reader of Result on this
                ' object.
                Return CType(Me.results(0),CLS_ServerInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetDatabaseUseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Each read of Result repeats this check and the conversion below; nothing is
                ' cached between reads.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFoliosDescargadosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' The DataTable is handed back by reference, not copied. Rows that one handler
                ' adds or removes are visible to any later reader of this Result.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetFoliosLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' A boxed Boolean True in element 0 would convert to -1 under Visual Basic rules,
                ' not to 1.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetLicenseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_LicenseInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element yields Nothing, so reading Result.ExpirationDate without a
                ' check throws NullReferenceException.
                Return CType(Me.results(0),CLS_LicenseInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetLicenseOwnerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ClientInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast checks the runtime type and does no member mapping. A CLS_LicenseInfo
                ' or any other object in element 0 raises InvalidCastException even where property
                ' names overlap.
                Return CType(Me.results(0),CLS_ClientInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetObtenerUrlDescargaCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' String conversion from Object keeps Nothing as Nothing and turns a boxed number
                ' such as 5 into "5", so numeric elements do not throw here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetObtenerVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataTable
            Get
                Me.RaiseExceptionIfNecessary
                ' A DataSet in element 0 is not unwrapped to its first table. The cast needs a
                ' DataTable itself and otherwise raises InvalidCastException.
                Return CType(Me.results(0),System.Data.DataTable)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ProjectInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' GetProjectCompletedEventArgs returns the same type, so one handler body that
                ' takes a CLS_ProjectInfo can serve both events.
                Return CType(Me.results(0),CLS_ProjectInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ProjectInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing element yields Nothing rather than an empty CLS_ProjectInfo, so
                ' ProjectCode and the other fields cannot be read without a null check.
                Return CType(Me.results(0),CLS_ProjectInfo)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_SatelliteSerialKeyInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' The array cast needs an actual CLS_SatelliteSerialKeyInfo array: an Object array
                ' holding such items raises InvalidCastException. A Nothing element gives Nothing,
                ' not an empty array.
                Return CType(Me.results(0),CLS_SatelliteSerialKeyInfo())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetProjectsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_ProjectInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' A zero-length array and Nothing are different results: For Each over the first
                ' runs no iterations, while For Each over Nothing throws NullReferenceException.
                Return CType(Me.results(0),CLS_ProjectInfo())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class GetSatelliteSerialKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As CLS_SatelliteSerialKeyInfo
            Get
                Me.RaiseExceptionIfNecessary
                ' Unlike GetProjectSerialKey, which yields an array, this returns a single
                ' CLS_SatelliteSerialKeyInfo; an array in element 0 would raise
                ' InvalidCastException here.
                Return CType(Me.results(0),CLS_SatelliteSerialKeyInfo)
            End Get
        End Property
    End Class
    
End Namespace

' Passes the results of two asynchronous service calls, TieneFoliosActivos and
' UpdateVerificationData, to their completion handlers. Each class keeps the raw result array it
' was built with. Its Result property rethrows any stored failure or cancellation and otherwise
' returns the first element as a Boolean.
Namespace LicenseService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class TieneFoliosActivosCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal e() As Object, ByVal ___exception As System.Exception, ByVal bCancelled As Boolean, ByVal userState As Object)
            MyBase.New(___exception, bCancelled, userState)
            ' Keeps the caller's array itself rather than a copy, so later changes to that array
            ' show through Result.
            Me.results = e
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType from Object follows Visual Basic conversion rules, so a Nothing element
                ' reads as False instead of throwing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class UpdateVerificationDataCompletedEventArgs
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
                ' A boxed True or False unboxes directly, a nonzero number converts to True, and
                ' the text "True" also converts.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace

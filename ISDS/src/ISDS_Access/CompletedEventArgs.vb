' Three event-argument classes carry the outcome of asynchronous calls returning
' tGetUserInfoOutput, tReqStatusOutput and tGetPasswInfoOutput. Each keeps the object array given
' to its Friend constructor, so only code in the same assembly can create one. It hands error,
' cancellation and caller state to AsyncCompletedEventArgs. Reading Result first rethrows any
' recorded failure, then casts the array's first element.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ISDS_Access
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUserInfoFromLoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only the first element of this array is ever read, so any extra elements are ignored.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As tGetUserInfoOutput
            Get
                ' Throws InvalidOperationException if the call was cancelled, or
                ' TargetInvocationException wrapping Error if it failed, so Result is never read
                ' from a failed call.
                Me.RaiseExceptionIfNecessary
                ' A Nothing element yields Nothing. An empty or Nothing array throws instead, and
                ' an element of another type raises InvalidCastException.
                Return CType(Me.results(0),tGetUserInfoOutput)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ChangeISDSPasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array reference is stored as is, so later changes to that array show through
            ' Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As tReqStatusOutput
            Get
                Me.RaiseExceptionIfNecessary
                ' This uses the same check-then-cast order as the first class, but expects
                ' tReqStatusOutput.
                Return CType(Me.results(0),tReqStatusOutput)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPasswordInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As tGetPasswInfoOutput
            Get
                Me.RaiseExceptionIfNecessary
                ' Swapping these two steps would let the cast run on a failed call's results.
                Return CType(Me.results(0),tGetPasswInfoOutput)
            End Get
        End Property
    End Class
    
End Namespace

Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ISDS_Info
    
    ''' <summary>
    ''' Request of GetListOfReceivedMessages. Empty: the service then lists the messages of the logged-in box.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tListOfFReceivedInput
    End Class
    
    ''' <summary>
    ''' Has no members, so it serializes as an empty element in the v20 namespace, like the
    ''' received-list request.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tListOfSentInput
    End Class
    
    ''' <summary>
    ''' Reply of both message lists: the records and the status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tListOfMessOutput
        
        ''' <summary>
        ''' Stays Nothing when the reply has no records element, which is why Get_ID tests dmRecords
        ''' before using it.
        ''' </summary>
        Private dmRecordsField As tRecordsArray
        
        ''' <summary>
        ''' Get_ID never reads the status, so a failed list call with no records simply ends in
        ''' Nothing there.
        ''' </summary>
        Private dmStatusField As tStatus
        
        Public Property dmRecords() As tRecordsArray
            Get
                Return Me.dmRecordsField
            End Get
            Set
                Me.dmRecordsField = value
            End Set
        End Property
        
        Public Property dmStatus() As tStatus
            Get
                Return Me.dmStatusField
            End Get
            Set
                Me.dmStatusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds only the repeated records under one enclosing element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tRecordsArray
        
        Private dmRecordField As tRecord()
        
        ''' <summary>
        ''' XmlElementAttribute on an array maps each dmRecord child element straight into an array
        ''' item, with no extra wrapper element per item.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("dmRecord")>  _
        Public Property dmRecord() As tRecord()
            Get
                Return Me.dmRecordField
            End Get
            Set
                Me.dmRecordField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One message of a list, with the members ISDS.Get_ID reads.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tRecord
        
        ''' <summary>
        ''' This is the value Get_ID returns and the value tIDMessInput later carries to
        ''' MessageDownload.
        ''' </summary>
        Private dmIDField As String
        
        ''' <summary>
        ''' Get_ID compares the end of this text with the origin ID followed by "]".
        ''' </summary>
        Private dmAnnotationField As String
        
        Public Property dmID() As String
            Get
                Return Me.dmIDField
            End Get
            Set
                Me.dmIDField = value
            End Set
        End Property
        
        Public Property dmAnnotation() As String
            Get
                Return Me.dmAnnotationField
            End Get
            Set
                Me.dmAnnotationField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Empty request type: an instance serializes to an element with no children.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tGetStateChangesInput
    End Class
    
    ''' <summary>
    ''' No members, so the request it types sends no fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tGetAuthorInput
    End Class
    
    ''' <summary>
    ''' Like the other empty inputs, it carries nothing but its element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tEraseMessageIntput
    End Class
    
    ''' <summary>
    ''' XmlSerializer skips reply elements it has no member for, so a reply read into this
    ''' member-less class keeps none of its contents.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMessageVerifyOutput
    End Class
    
    ''' <summary>
    ''' Holds nothing of the envelope reply, for the same reason as tMessageVerifyOutput.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMessEnvelDownOutput
    End Class
    
    ''' <summary>
    ''' Member-less output type; reading a reply into it only tells that the call returned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMarkMessOutput
    End Class
    
    ''' <summary>
    ''' No members, so no delivery data survives deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tDeliveryMessageOutput
    End Class
    
    ''' <summary>
    ''' Member-less, so the signed delivery reply is skipped entirely.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tSignDelivMessOutput
    End Class
    
    ''' <summary>
    ''' No members; the reply's status is not kept.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tConfirmDeliveryOutput
    End Class
    
    ''' <summary>
    ''' Empty output type; any state changes in the reply are dropped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tGetStateChangesOutput
    End Class
    
    ''' <summary>
    ''' Empty output type; the author data in the reply is dropped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tGetAuthorOutput
    End Class
    
    ''' <summary>
    ''' Empty output type, like the others before it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tEraseMessageOutput
    End Class
    
    ''' <summary>
    ''' Outcome of an asynchronous call: AsyncCompletedEventArgs keeps the error, the cancel flag
    ''' and the user state, and this class adds the returned values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerifyMessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Values returned by the call, in order; Result reads only element 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly creates it; the array reference is stored as
        ''' given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tMessageVerifyOutput
            Get
                ' Throws before the cast when the call failed or was cancelled: a
                ' TargetInvocationException wrapping Error, or InvalidOperationException on
                ' cancel.
                Me.RaiseExceptionIfNecessary
                ' CType throws InvalidCastException if element 0 is of another type; a Nothing
                ' element yields Nothing.
                Return CType(Me.results(0),tMessageVerifyOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as VerifyMessageCompletedEventArgs, typed for the envelope download.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MessageEnvelopeDownloadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result of a failed call throws rather than returning Nothing, so a handler
        ''' should test Error or Cancelled first.
        ''' </summary>
        Public ReadOnly Property Result() As tMessEnvelDownOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tMessEnvelDownOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for the mark-as-downloaded call; its Result is the member-less tMarkMessOutput.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MarkMessageAsDownloadedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Throws again on each read while Error is set, not only on the first.
        ''' </summary>
        Public ReadOnly Property Result() As tMarkMessOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tMarkMessOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for the delivery info call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetDeliveryInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The object returned carries no delivery fields, since tDeliveryMessageOutput has none.
        ''' </summary>
        Public ReadOnly Property Result() As tDeliveryMessageOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tDeliveryMessageOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for the signed delivery info call, typed as tSignDelivMessOutput.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetSignedDeliveryInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' UserState, kept by the base class, is the object passed when the call was started, which
        ''' lets a handler tell concurrent calls apart.
        ''' </summary>
        Public ReadOnly Property Result() As tSignDelivMessOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tSignDelivMessOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Both list calls, sent and received, return tListOfMessOutput, so this class and the next
    ''' differ only in name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetListOfSentMessagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A successful read gives the records and status of the sent-message list.
        ''' </summary>
        Public ReadOnly Property Result() As tListOfMessOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tListOfMessOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Asynchronous form of the list Get_ID requests; Result carries the same records and status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetListOfReceivedMessagesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' dmRecords can still be Nothing here, just as in the synchronous reply.
        ''' </summary>
        Public ReadOnly Property Result() As tListOfMessOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tListOfMessOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for the confirm delivery call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ConfirmDeliveryCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Result is the member-less tConfirmDeliveryOutput, so only Error and Cancelled say how
        ''' the call went.
        ''' </summary>
        Public ReadOnly Property Result() As tConfirmDeliveryOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tConfirmDeliveryOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for the state changes call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetMessageStateChangesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Cast of element 0 to tGetStateChangesOutput, after the error and cancel check.
        ''' </summary>
        Public ReadOnly Property Result() As tGetStateChangesOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tGetStateChangesOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for the message author call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetMessageAuthorCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Gives a tGetAuthorOutput, which holds none of the reply's fields.
        ''' </summary>
        Public ReadOnly Property Result() As tGetAuthorOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tGetAuthorOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for the erase message call, built like the twelve classes above it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class EraseMessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Result holds no data; success is known only from Error being Nothing and Cancelled being
        ''' False.
        ''' </summary>
        Public ReadOnly Property Result() As tEraseMessageOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tEraseMessageOutput)
            End Get
        End Property
    End Class
    
End Namespace

' Holds the XML-serializable message classes, the async completion argument classes and the
' handler delegates used for the ISDS web service operations. Each data class keeps its values in
' private backing fields behind public properties. XmlSerializer reads and writes those
' properties, and the attributes on each property decide whether an element is omitted, written as
' xsi:nil, or paired with a Specified flag. Each completion argument class receives an object
' array of results through its constructor. Its Result property first rethrows any stored error or
' cancellation, then casts element 0 to that operation's output type. The delegates fix the
' handler signature for each operation's completed event.
Namespace ISDS_Service
    
    ''' <summary>
    ''' Message envelope mapped as an anonymous schema type, so it has no global XML type name and
    ''' only appears nested inside its parent element. String properties marked IsNullable are
    ''' written as elements carrying xsi:nil when they hold Nothing. Those without the mark, such as
    ''' dmID, are left out of the XML entirely, so the two groups behave differently on Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tReturnedMessageDmDm
        
        Private dmIDField As String
        
        Private dbIDSenderField As String
        
        Private dmSenderField As String
        
        Private dmSenderAddressField As String
        
        Private dmSenderTypeField As Integer
        
        Private dmRecipientField As String
        
        Private dmRecipientAddressField As String
        
        ''' <summary>
        ''' Works together with dmAmbiguousRecipientFieldSpecified: XmlSerializer writes this
        ''' element only when that flag is True, and sets the flag when it reads the element.
        ''' Assigning a value without also setting the flag therefore leaves the element out of the
        ''' output.
        ''' </summary>
        Private dmAmbiguousRecipientField As System.Nullable(Of Boolean)
        
        Private dmAmbiguousRecipientFieldSpecified As Boolean
        
        Private dmSenderOrgUnitField As String
        
        Private dmSenderOrgUnitNumField As String
        
        Private dbIDRecipientField As String
        
        Private dmRecipientOrgUnitField As String
        
        Private dmRecipientOrgUnitNumField As String
        
        Private dmToHandsField As String
        
        Private dmAnnotationField As String
        
        Private dmRecipientRefNumberField As String
        
        Private dmSenderRefNumberField As String
        
        Private dmRecipientIdentField As String
        
        Private dmSenderIdentField As String
        
        Private dmLegalTitleLawField As String
        
        Private dmLegalTitleYearField As String
        
        Private dmLegalTitleSectField As String
        
        Private dmLegalTitleParField As String
        
        Private dmLegalTitlePointField As String
        
        ''' <summary>
        ''' Unlike dmAmbiguousRecipient, these two nullable booleans have no Specified companion.
        ''' The element is therefore always written, and Nothing goes out as an xsi:nil element
        ''' rather than being dropped.
        ''' </summary>
        Private dmPersonalDeliveryField As System.Nullable(Of Boolean)
        
        Private dmAllowSubstDeliveryField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' Backing array for dmFiles. It may be Nothing or empty, so readers must check before
        ''' indexing.
        ''' </summary>
        Private dmFilesField() As tFilesArrayDmFile
        
        Public Property dmID() As String
            Get
                Return Me.dmIDField
            End Get
            Set
                Me.dmIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable True: a Nothing sender ID still produces the element, marked xsi:nil="true",
        ''' instead of omitting it. The same rule applies to every string property below that
        ''' carries this attribute.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbIDSender() As String
            Get
                Return Me.dbIDSenderField
            End Get
            Set
                Me.dbIDSenderField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSender() As String
            Get
                Return Me.dmSenderField
            End Get
            Set
                Me.dmSenderField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderAddress() As String
            Get
                Return Me.dmSenderAddressField
            End Get
            Set
                Me.dmSenderAddressField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain Integer with no IsNullable mark and no Specified flag, so this element is always
        ''' serialized. A sender type that was never assigned goes out as 0 rather than being left
        ''' out.
        ''' </summary>
        Public Property dmSenderType() As Integer
            Get
                Return Me.dmSenderTypeField
            End Get
            Set
                Me.dmSenderTypeField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipient() As String
            Get
                Return Me.dmRecipientField
            End Get
            Set
                Me.dmRecipientField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientAddress() As String
            Get
                Return Me.dmRecipientAddressField
            End Get
            Set
                Me.dmRecipientAddressField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer checks the Specified flag first. When the flag is True and the value is
        ''' Nothing, the element is written with xsi:nil. When the flag is False, the element is
        ''' omitted whatever the value holds.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAmbiguousRecipient() As System.Nullable(Of Boolean)
            Get
                Return Me.dmAmbiguousRecipientField
            End Get
            Set
                Me.dmAmbiguousRecipientField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer still links it to
        ''' dmAmbiguousRecipient by the Specified name suffix, so renaming either property breaks
        ''' the pairing silently.
        ''' </summary>
        <Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dmAmbiguousRecipientSpecified() As Boolean
            Get
                Return Me.dmAmbiguousRecipientFieldSpecified
            End Get
            Set
                Me.dmAmbiguousRecipientFieldSpecified = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderOrgUnit() As String
            Get
                Return Me.dmSenderOrgUnitField
            End Get
            Set
                Me.dmSenderOrgUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The schema type is xs:integer but the value is held as a String, so digits of any length
        ''' fit without overflow. Code that needs arithmetic on it must parse the text itself.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmSenderOrgUnitNum() As String
            Get
                Return Me.dmSenderOrgUnitNumField
            End Get
            Set
                Me.dmSenderOrgUnitNumField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbIDRecipient() As String
            Get
                Return Me.dbIDRecipientField
            End Get
            Set
                Me.dbIDRecipientField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientOrgUnit() As String
            Get
                Return Me.dmRecipientOrgUnitField
            End Get
            Set
                Me.dmRecipientOrgUnitField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmRecipientOrgUnitNum() As String
            Get
                Return Me.dmRecipientOrgUnitNumField
            End Get
            Set
                Me.dmRecipientOrgUnitNumField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmToHands() As String
            Get
                Return Me.dmToHandsField
            End Get
            Set
                Me.dmToHandsField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAnnotation() As String
            Get
                Return Me.dmAnnotationField
            End Get
            Set
                Me.dmAnnotationField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientRefNumber() As String
            Get
                Return Me.dmRecipientRefNumberField
            End Get
            Set
                Me.dmRecipientRefNumberField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderRefNumber() As String
            Get
                Return Me.dmSenderRefNumberField
            End Get
            Set
                Me.dmSenderRefNumberField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientIdent() As String
            Get
                Return Me.dmRecipientIdentField
            End Get
            Set
                Me.dmRecipientIdentField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderIdent() As String
            Get
                Return Me.dmSenderIdentField
            End Get
            Set
                Me.dmSenderIdentField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same xs:integer-as-text form as the org unit numbers, and dmLegalTitleYear follows it
        ''' too. Section, paragraph and point are plain strings with no integer typing.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmLegalTitleLaw() As String
            Get
                Return Me.dmLegalTitleLawField
            End Get
            Set
                Me.dmLegalTitleLawField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmLegalTitleYear() As String
            Get
                Return Me.dmLegalTitleYearField
            End Get
            Set
                Me.dmLegalTitleYearField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitleSect() As String
            Get
                Return Me.dmLegalTitleSectField
            End Get
            Set
                Me.dmLegalTitleSectField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitlePar() As String
            Get
                Return Me.dmLegalTitleParField
            End Get
            Set
                Me.dmLegalTitleParField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitlePoint() As String
            Get
                Return Me.dmLegalTitlePointField
            End Get
            Set
                Me.dmLegalTitlePointField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Three-state value: True, False, or Nothing. Nothing serializes as xsi:nil, and an
        ''' xsi:nil element read back becomes Nothing, not False.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmPersonalDelivery() As System.Nullable(Of Boolean)
            Get
                Return Me.dmPersonalDeliveryField
            End Get
            Set
                Me.dmPersonalDeliveryField = value
            End Set
        End Property
        
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAllowSubstDelivery() As System.Nullable(Of Boolean)
            Get
                Return Me.dmAllowSubstDeliveryField
            End Get
            Set
                Me.dmAllowSubstDeliveryField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each array entry is written as a dmFile child inside a dmFiles wrapper element.
        ''' IsNullable False means items are never emitted in xsi:nil form. There is no XmlArray
        ''' attribute making the wrapper nullable, so a Nothing array omits the wrapper.
        ''' </summary>
        <Xml.Serialization.XmlArrayItemAttribute("dmFile", IsNullable:=false)> _
        Public Property dmFiles() As tFilesArrayDmFile()
            Get
                Return Me.dmFilesField
            End Get
            Set
                Me.dmFilesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The type that MessageDownloadCompletedEventArgs.Result casts to, holding a returned message
    ''' together with a status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMessDownOutput
        
        Private dmReturnedMessageField As tReturnedMessage
        
        Private dmStatusField As tStatus
        
        ''' <summary>
        ''' May arrive as xsi:nil and deserialize to Nothing, so callers must test for Nothing
        ''' before reading the message's fields.
        ''' </summary>
        <Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmReturnedMessage() As tReturnedMessage
            Get
                Return Me.dmReturnedMessageField
            End Get
            Set
                Me.dmReturnedMessageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No IsNullable mark, so a Nothing status is omitted when serialized rather than written
        ''' as nil.
        ''' </summary>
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
    ''' Request body carrying only a message ID. With no IsNullable mark, a Nothing dmID leaves the
    ''' element out entirely.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tIDMessInput
        
        Private dmIDField As String
        
        Public Property dmID() As String
            Get
                Return Me.dmIDField
            End Get
            Set
                Me.dmIDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The type that CreateMessageCompletedEventArgs.Result casts to, pairing a message ID with a
    ''' status object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMessageCreateOutput
        
        Private dmIDField As String
        
        Private dmStatusField As tStatus
        
        Public Property dmID() As String
            Get
                Return Me.dmIDField
            End Get
            Set
                Me.dmIDField = value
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
    ''' Completion arguments for the create-message call. Handlers receive this object and read the
    ''' typed output through Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateMessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values as handed to the constructor. Only element 0 is ever read, by Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds it. The exception, cancelled and userState
        ''' arguments go to AsyncCompletedEventArgs, which exposes them as Error, Cancelled and
        ''' UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tMessageCreateOutput
            Get
                ' Throws before any cast when the call did not succeed: a
                ' TargetInvocationException wrapping Error if the call failed, or an
                ' InvalidOperationException if it was cancelled. Handlers that check e.Error and
                ' e.Cancelled first avoid this throw.
                Me.RaiseExceptionIfNecessary
                ' A direct cast, so a results array that is Nothing, empty, or holds another type
                ' throws instead of yielding Nothing. For example, results = {output, x} returns
                ' output and ignores x.
                Return CType(Me.results(0),tMessageCreateOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments for message download. The rethrow-then-cast rule is the same as in
    ''' CreateMessageCompletedEventArgs, with tMessDownOutput as the result type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MessageDownloadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tMessDownOutput
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 must be a tMessDownOutput or Nothing; any other object makes this cast
                ' throw InvalidCastException.
                Return CType(Me.results(0),tMessDownOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments whose Result is cast to tSignedMessDownOutput after the usual error and
    ''' cancellation check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SignedMessageDownloadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tSignedMessDownOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tSignedMessDownOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same result type and logic as SignedMessageDownloadCompletedEventArgs. Only the class
    ''' differs, and so does the handler delegate that receives it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SignedSentMessageDownloadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tSignedMessDownOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tSignedMessDownOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments whose Result yields a tMultipleMessageCreateOutput, after rethrowing
    ''' any stored failure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateMultipleMessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tMultipleMessageCreateOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tMultipleMessageCreateOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments whose Result yields a tAuthenticateMessageOutput. Reading it on a
    ''' failed call throws rather than returning Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AuthenticateMessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tAuthenticateMessageOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tAuthenticateMessageOutput)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion arguments whose Result yields a tResignDocOutput, following the same guard and
    ''' element 0 cast as the classes above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ResignISDSDocumentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tResignDocOutput
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),tResignDocOutput)
            End Get
        End Property
    End Class
End Namespace

Namespace ISDS_Access
    
    ''' <summary>
    ''' Each delegate in this block fixes the handler signature, a sender plus an operation-specific
    ''' argument object, that a method must match to subscribe to the corresponding completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ChangeISDSPasswordCompletedEventHandler(ByVal sender As Object, ByVal e As ChangeISDSPasswordCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetOwnerInfoFromLoginCompletedEventHandler(ByVal sender As Object, ByVal e As GetOwnerInfoFromLoginCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPasswordInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetPasswordInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetUserInfoFromLoginCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserInfoFromLoginCompletedEventArgs)
    
    ''' <summary>
    ''' XmlSerializer writes and reads these members by name. Each name must equal the schema's
    ''' enumeration text exactly, and an unknown value in incoming XML makes deserialization throw.
    ''' Renaming a member changes the XML; reordering changes only the underlying Integer values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Enum tDbType
        
        ''' <summary>
        ''' Members are numbered implicitly from 0 in declaration order, so FO is 0 and OVM_REQ is
        ''' 11. Code that stores the Integer form depends on this order staying fixed.
        ''' </summary>
        FO
        
        PFO
        
        PFO_ADVOK
        
        PFO_DANPOR
        
        PFO_INSSPR
        
        PO
        
        PO_ZAK
        
        PO_REQ
        
        OVM
        
        OVM_NOTAR
        
        OVM_EXEKUT
        
        OVM_REQ
    End Enum
    
    ''' <summary>
    ''' Serialized by member name like tDbType. The implicit Integer values run from PRIMARY_USER =
    ''' 0 to LIQUIDATOR = 5 in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Enum tUserType
        
        PRIMARY_USER
        
        ENTRUSTED_USER
        
        ADMINISTRATOR
        
        OFFICIAL
        
        OFFICIAL_CERT
        
        LIQUIDATOR
    End Enum
End Namespace

Namespace ISDS_Info
    
    ''' <summary>
    ''' Handler signatures for the completed events in this namespace. Each delegate pairs the
    ''' sender with the argument class for one operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ConfirmDeliveryCompletedEventHandler(ByVal sender As Object, ByVal e As ConfirmDeliveryCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub EraseMessageCompletedEventHandler(ByVal sender As Object, ByVal e As EraseMessageCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetDeliveryInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetDeliveryInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetListOfReceivedMessagesCompletedEventHandler(ByVal sender As Object, ByVal e As GetListOfReceivedMessagesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetListOfSentMessagesCompletedEventHandler(ByVal sender As Object, ByVal e As GetListOfSentMessagesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetMessageAuthorCompletedEventHandler(ByVal sender As Object, ByVal e As GetMessageAuthorCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetMessageStateChangesCompletedEventHandler(ByVal sender As Object, ByVal e As GetMessageStateChangesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetSignedDeliveryInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetSignedDeliveryInfoCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MarkMessageAsDownloadedCompletedEventHandler(ByVal sender As Object, ByVal e As MarkMessageAsDownloadedCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MessageEnvelopeDownloadCompletedEventHandler(ByVal sender As Object, ByVal e As MessageEnvelopeDownloadCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub VerifyMessageCompletedEventHandler(ByVal sender As Object, ByVal e As VerifyMessageCompletedEventArgs)
End Namespace

Namespace ISDS_Service
    
    ''' <summary>
    ''' Handler signatures for this namespace's completed events. Each one takes the matching
    ''' argument class defined above, whose Result is guarded by RaiseExceptionIfNecessary.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub AuthenticateMessageCompletedEventHandler(ByVal sender As Object, ByVal e As AuthenticateMessageCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CreateMessageCompletedEventHandler(ByVal sender As Object, ByVal e As CreateMessageCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CreateMultipleMessageCompletedEventHandler(ByVal sender As Object, ByVal e As CreateMultipleMessageCompletedEventArgs)
    
    ''' <summary>
    ''' Takes the base AsyncCompletedEventArgs, so handlers see Error, Cancelled and UserState but
    ''' no Result property.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DummyOperationCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub MessageDownloadCompletedEventHandler(ByVal sender As Object, ByVal e As MessageDownloadCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub ResignISDSDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As ResignISDSDocumentCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SignedMessageDownloadCompletedEventHandler(ByVal sender As Object, ByVal e As SignedMessageDownloadCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub SignedSentMessageDownloadCompletedEventHandler(ByVal sender As Object, ByVal e As SignedSentMessageDownloadCompletedEventArgs)
    
    ''' <summary>
    ''' Anonymous schema type whose lowercase member names are the exact XML text, so they must not
    ''' be recased. The implicit Integer values run from main = 0 to meta = 3 in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Enum tFilesArrayDmFileDmFileMetaType
        
        main
        
        enclosure
        
        signature
        
        meta
    End Enum
End Namespace

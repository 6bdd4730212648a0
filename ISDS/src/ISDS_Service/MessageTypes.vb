' Defines the XML message shapes that one service exchanges, as plain classes that XmlSerializer
' converts to and from elements in a single XML namespace. Request types such as
' tMultipleMessageCreateInput nest an envelope, a recipient array and a file array. Each of the
' four Output types pairs its payload with a tStatus holding a code and a message. Every property
' only reads or writes its backing field, so all behaviour comes from the serialization
' attributes. They choose element or attribute, base64 or date encoding, and xsi:nil output for
' Nothing, while the ignored Specified flags decide whether an optional element is written at all.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ISDS_Service
    
    ''' <summary>
    ''' Envelope for a send to a single recipient. It holds sender and recipient org-unit data,
    ''' reference numbers, the legal-title parts, delivery flags and a dmType attribute. Nearly
    ''' every element is IsNullable, so a member left as Nothing is still written, as an element
    ''' marked xsi:nil="true", rather than dropped. Only dmOVM and dmPublishOwnID can be left out
    ''' entirely, through their Specified flags. XmlSerializer writes elements in property
    ''' declaration order, so moving a property here changes the element order on the wire.
    ''' DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20"),  _
     System.SerializableAttribute()>  _
    Public Class tMessageEnvelopeSub
        
        Private dmSenderOrgUnitField As String
        
        ''' <summary>
        ''' Kept as text even though the XML type is integer; see dmSenderOrgUnitNum.
        ''' </summary>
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
        ''' Has no Specified companion, so Nothing here is sent as a nil element, never omitted.
        ''' </summary>
        Private dmPersonalDeliveryField As System.Nullable(Of Boolean)
        
        Private dmAllowSubstDeliveryField As System.Nullable(Of Boolean)
        
        Private dmOVMField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' Starts as False, so a new instance leaves dmOVM out of the XML even after dmOVM has a
        ''' value, until this flag is set to True.
        ''' </summary>
        Private dmOVMFieldSpecified As Boolean
        
        Private dmPublishOwnIDField As System.Nullable(Of Boolean)
        
        Private dmPublishOwnIDFieldSpecified As Boolean
        
        Private dmTypeField As String
        
        ''' <summary>
        ''' With IsNullable true, Nothing is written as &lt;dmSenderOrgUnit xsi:nil="true"/&gt;, and
        ''' a nil element read back sets this property to Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderOrgUnit() As String
            Get
                Return Me.dmSenderOrgUnitField
            End Get
            Set
                Me.dmSenderOrgUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The schema type is xsd:integer, but the value is held as a String, so the serializer
        ''' writes the text as given and returns the text it reads. Arithmetic needs an explicit
        ''' parse, for example Long.Parse("12") gives 12. The setter performs no digit check.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmSenderOrgUnitNum() As String
            Get
                Return Me.dmSenderOrgUnitNumField
            End Get
            Set
                Me.dmSenderOrgUnitNumField = value
            End Set
        End Property
        
        ''' <summary>
        ''' In the single-recipient form the recipient identifier sits inside the envelope. It is
        ''' nullable here, unlike the same member in tRecipients.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbIDRecipient() As String
            Get
                Return Me.dbIDRecipientField
            End Get
            Set
                Me.dbIDRecipientField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientOrgUnit() As String
            Get
                Return Me.dmRecipientOrgUnitField
            End Get
            Set
                Me.dmRecipientOrgUnitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmRecipientOrgUnitNum() As String
            Get
                Return Me.dmRecipientOrgUnitNumField
            End Get
            Set
                Me.dmRecipientOrgUnitNumField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmToHands() As String
            Get
                Return Me.dmToHandsField
            End Get
            Set
                Me.dmToHandsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAnnotation() As String
            Get
                Return Me.dmAnnotationField
            End Get
            Set
                Me.dmAnnotationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientRefNumber() As String
            Get
                Return Me.dmRecipientRefNumberField
            End Get
            Set
                Me.dmRecipientRefNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderRefNumber() As String
            Get
                Return Me.dmSenderRefNumberField
            End Get
            Set
                Me.dmSenderRefNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientIdent() As String
            Get
                Return Me.dmRecipientIdentField
            End Get
            Set
                Me.dmRecipientIdentField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderIdent() As String
            Get
                Return Me.dmSenderIdentField
            End Get
            Set
                Me.dmSenderIdentField = value
            End Set
        End Property
        
        ''' <summary>
        ''' First of the five legal-title parts. Law and Year are declared integer and travel as
        ''' text, while Sect, Par and Point are free strings.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmLegalTitleLaw() As String
            Get
                Return Me.dmLegalTitleLawField
            End Get
            Set
                Me.dmLegalTitleLawField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmLegalTitleYear() As String
            Get
                Return Me.dmLegalTitleYearField
            End Get
            Set
                Me.dmLegalTitleYearField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitleSect() As String
            Get
                Return Me.dmLegalTitleSectField
            End Get
            Set
                Me.dmLegalTitleSectField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitlePar() As String
            Get
                Return Me.dmLegalTitleParField
            End Get
            Set
                Me.dmLegalTitleParField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitlePoint() As String
            Get
                Return Me.dmLegalTitlePointField
            End Get
            Set
                Me.dmLegalTitlePointField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Three states: True, False, or Nothing written as nil. Because it has no Specified flag,
        ''' this element appears in every serialized envelope.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmPersonalDelivery() As System.Nullable(Of Boolean)
            Get
                Return Me.dmPersonalDeliveryField
            End Get
            Set
                Me.dmPersonalDeliveryField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAllowSubstDelivery() As System.Nullable(Of Boolean)
            Get
                Return Me.dmAllowSubstDeliveryField
            End Get
            Set
                Me.dmAllowSubstDeliveryField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Output depends on two properties. With dmOVMSpecified False, no element is written. With
        ''' it True and dmOVM = True, the element holds true. With it True and dmOVM Nothing, the
        ''' element is written as nil. On reading, the serializer sets dmOVMSpecified to True
        ''' whenever the element is present, including when it is nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmOVM() As System.Nullable(Of Boolean)
            Get
                Return Me.dmOVMField
            End Get
            Set
                Me.dmOVMField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML. XmlSerializer matches the name pattern of a
        ''' property followed by Specified and consults the flag instead of writing it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dmOVMSpecified() As Boolean
            Get
                Return Me.dmOVMFieldSpecified
            End Get
            Set
                Me.dmOVMFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same optional-and-nullable pairing as dmOVM, controlled by
        ''' dmPublishOwnIDSpecified.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmPublishOwnID() As System.Nullable(Of Boolean)
            Get
                Return Me.dmPublishOwnIDField
            End Get
            Set
                Me.dmPublishOwnIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dmPublishOwnIDSpecified() As Boolean
            Get
                Return Me.dmPublishOwnIDFieldSpecified
            End Get
            Set
                Me.dmPublishOwnIDFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute on the envelope's start tag. A Nothing value leaves the
        ''' attribute out, because attributes cannot carry xsi:nil.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmType() As String
            Get
                Return Me.dmTypeField
            End Get
            Set
                Me.dmTypeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response carrying the resulting document bytes, an optional date and the call status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tResignDocOutput
        
        Private dmResultDocField() As Byte
        
        Private dmValidToField As Date
        
        Private dmValidToFieldSpecified As Boolean
        
        Private dmStatusField As tStatus
        
        ''' <summary>
        ''' The bytes travel as base64 text. Nothing becomes a nil element, while a zero-length
        ''' array gives an element with empty content.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true)>  _
        Public Property dmResultDoc() As Byte()
            Get
                Return Me.dmResultDocField
            End Get
            Set
                Me.dmResultDocField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType date writes only the calendar day, in yyyy-MM-dd form, so any time of day on
        ''' the Date is dropped and comes back as midnight. Date is a value type that cannot be
        ''' Nothing, so presence is tracked by dmValidToSpecified. An unset value is 0001-01-01 and
        ''' is written only if that flag is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")>  _
        Public Property dmValidTo() As Date
            Get
                Return Me.dmValidToField
            End Get
            Set
                Me.dmValidToField = value
            End Set
        End Property
        
        ''' <summary>
        ''' False by default, which keeps dmValidTo out of the output. The serializer sets it to
        ''' True when a dmValidTo element is read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dmValidToSpecified() As Boolean
            Get
                Return Me.dmValidToFieldSpecified
            End Get
            Set
                Me.dmValidToFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Has no IsNullable, so a Nothing status is simply left out rather than sent as nil.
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
    ''' Code and message pair used by every Output type and by tMStatus. Both members are plain
    ''' elements, and either one is omitted when it is Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tStatus
        
        Private dmStatusCodeField As String
        
        Private dmStatusMessageField As String
        
        Public Property dmStatusCode() As String
            Get
                Return Me.dmStatusCodeField
            End Get
            Set
                Me.dmStatusCodeField = value
            End Set
        End Property
        
        Public Property dmStatusMessage() As String
            Get
                Return Me.dmStatusMessageField
            End Get
            Set
                Me.dmStatusMessageField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request carrying a single document, the counterpart of tResignDocOutput.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tResignDocInput
        
        Private dmDocField() As Byte
        
        ''' <summary>
        ''' Not nullable, so a Nothing array leaves the dmDoc element out altogether instead of
        ''' sending nil. A filled array is written as base64 text.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property dmDoc() As Byte()
            Get
                Return Me.dmDocField
            End Get
            Set
                Me.dmDocField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response holding a result flag plus the call status. dmAuthResult can be absent, nil, or
    ''' true or false, following the same two-property rule traced for dmOVM.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tAuthenticateMessageOutput
        
        Private dmAuthResultField As System.Nullable(Of Boolean)
        
        Private dmAuthResultFieldSpecified As Boolean
        
        Private dmStatusField As tStatus
        
        ''' <summary>
        ''' To tell an absent element from a nil one, check dmAuthResultSpecified first and then
        ''' HasValue. Reading .Value while the result is Nothing throws InvalidOperationException.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAuthResult() As System.Nullable(Of Boolean)
            Get
                Return Me.dmAuthResultField
            End Get
            Set
                Me.dmAuthResultField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dmAuthResultSpecified() As Boolean
            Get
                Return Me.dmAuthResultFieldSpecified
            End Get
            Set
                Me.dmAuthResultFieldSpecified = value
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
    ''' Request carrying one message as raw bytes, sent base64-encoded.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tAuthenticateMessageInput
        
        Private dmMessageField() As Byte
        
        ''' <summary>
        ''' A Nothing array omits the element, because IsNullable is not set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property dmMessage() As Byte()
            Get
                Return Me.dmMessageField
            End Get
            Set
                Me.dmMessageField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs an identifier with its own tStatus, giving one result per entry in
    ''' tMultipleMessageCreateOutput.dmMultipleStatus alongside the overall dmStatus.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMStatus
        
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
    ''' Response to a multi-recipient create: a list of per-entry results followed by one overall
    ''' status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMultipleMessageCreateOutput
        
        Private dmMultipleStatusField() As tMStatus
        
        Private dmStatusField As tStatus
        
        ''' <summary>
        ''' XmlArray wraps the items in a dmMultipleStatus element, and XmlArrayItem names each
        ''' tMStatus dmSingleStatus. For example, two entries give
        ''' &lt;dmMultipleStatus&gt;&lt;dmSingleStatus&gt;…&lt;/dmSingleStatus&gt;&lt;dmSingleStatus&gt;…&lt;/dmSingleStatus&gt;&lt;/dmMultipleStatus&gt;.
        ''' A Nothing array is written as a nil wrapper, while an empty array gives an empty
        ''' wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute("dmSingleStatus")>  _
        Public Property dmMultipleStatus() As tMStatus()
            Get
                Return Me.dmMultipleStatusField
            End Get
            Set
                Me.dmMultipleStatusField = value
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
    ''' Shared envelope for a send to many recipients. It has the sender, reference, legal-title and
    ''' delivery members of tMessageEnvelopeSub in the same relative order. It omits dbIDRecipient,
    ''' dmRecipientOrgUnit, dmRecipientOrgUnitNum and dmToHands, which come per recipient from
    ''' tRecipients. dmType is added by tMultipleMessageCreateInputDmEnvelope. dmRecipientRefNumber
    ''' and dmRecipientIdent stay here, so one value applies to the whole send.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMultipleMessageEnvelopeSub
        
        Private dmSenderOrgUnitField As String
        
        Private dmSenderOrgUnitNumField As String
        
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
        
        Private dmPersonalDeliveryField As System.Nullable(Of Boolean)
        
        Private dmAllowSubstDeliveryField As System.Nullable(Of Boolean)
        
        Private dmOVMField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' Starts as False, which keeps dmOVM out of the XML until it is set to True.
        ''' </summary>
        Private dmOVMFieldSpecified As Boolean
        
        Private dmPublishOwnIDField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' Starts as False, which keeps dmPublishOwnID out of the XML until it is set to True.
        ''' </summary>
        Private dmPublishOwnIDFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderOrgUnit() As String
            Get
                Return Me.dmSenderOrgUnitField
            End Get
            Set
                Me.dmSenderOrgUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Held as text under the integer schema type. The setter does not check that the text
        ''' contains digits.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmSenderOrgUnitNum() As String
            Get
                Return Me.dmSenderOrgUnitNumField
            End Get
            Set
                Me.dmSenderOrgUnitNumField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAnnotation() As String
            Get
                Return Me.dmAnnotationField
            End Get
            Set
                Me.dmAnnotationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientRefNumber() As String
            Get
                Return Me.dmRecipientRefNumberField
            End Get
            Set
                Me.dmRecipientRefNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderRefNumber() As String
            Get
                Return Me.dmSenderRefNumberField
            End Get
            Set
                Me.dmSenderRefNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientIdent() As String
            Get
                Return Me.dmRecipientIdentField
            End Get
            Set
                Me.dmRecipientIdentField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmSenderIdent() As String
            Get
                Return Me.dmSenderIdentField
            End Get
            Set
                Me.dmSenderIdentField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Law and Year are integer-typed text; the other legal-title parts are free strings.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmLegalTitleLaw() As String
            Get
                Return Me.dmLegalTitleLawField
            End Get
            Set
                Me.dmLegalTitleLawField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmLegalTitleYear() As String
            Get
                Return Me.dmLegalTitleYearField
            End Get
            Set
                Me.dmLegalTitleYearField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitleSect() As String
            Get
                Return Me.dmLegalTitleSectField
            End Get
            Set
                Me.dmLegalTitleSectField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitlePar() As String
            Get
                Return Me.dmLegalTitleParField
            End Get
            Set
                Me.dmLegalTitleParField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmLegalTitlePoint() As String
            Get
                Return Me.dmLegalTitlePointField
            End Get
            Set
                Me.dmLegalTitlePointField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Has no Specified flag, so Nothing is written as a nil element rather than omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmPersonalDelivery() As System.Nullable(Of Boolean)
            Get
                Return Me.dmPersonalDeliveryField
            End Get
            Set
                Me.dmPersonalDeliveryField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAllowSubstDelivery() As System.Nullable(Of Boolean)
            Get
                Return Me.dmAllowSubstDeliveryField
            End Get
            Set
                Me.dmAllowSubstDeliveryField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when dmOVMSpecified is True. In that case Nothing gives a nil element, and
        ''' True or False gives the value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmOVM() As System.Nullable(Of Boolean)
            Get
                Return Me.dmOVMField
            End Get
            Set
                Me.dmOVMField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dmOVMSpecified() As Boolean
            Get
                Return Me.dmOVMFieldSpecified
            End Get
            Set
                Me.dmOVMFieldSpecified = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmPublishOwnID() As System.Nullable(Of Boolean)
            Get
                Return Me.dmPublishOwnIDField
            End Get
            Set
                Me.dmPublishOwnIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dmPublishOwnIDSpecified() As Boolean
            Get
                Return Me.dmPublishOwnIDFieldSpecified
            End Get
            Set
                Me.dmPublishOwnIDFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One addressee entry in tMultipleMessageCreateInput.dmRecipients. It carries the
    ''' recipient-side members that tMultipleMessageEnvelopeSub leaves out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tRecipients
        
        Private dbIDRecipientField As String
        
        Private dmRecipientOrgUnitField As String
        
        Private dmRecipientOrgUnitNumField As String
        
        Private dmToHandsField As String
        
        ''' <summary>
        ''' Unlike the matching member of tMessageEnvelopeSub, this one is not IsNullable, so
        ''' Nothing drops the element instead of sending nil.
        ''' </summary>
        Public Property dbIDRecipient() As String
            Get
                Return Me.dbIDRecipientField
            End Get
            Set
                Me.dbIDRecipientField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmRecipientOrgUnit() As String
            Get
                Return Me.dmRecipientOrgUnitField
            End Get
            Set
                Me.dmRecipientOrgUnitField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Integer-typed text that is nullable, so Nothing becomes a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmRecipientOrgUnitNum() As String
            Get
                Return Me.dmRecipientOrgUnitNumField
            End Get
            Set
                Me.dmRecipientOrgUnitNumField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmToHands() As String
            Get
                Return Me.dmToHandsField
            End Get
            Set
                Me.dmToHandsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request that sends one envelope and one set of files to a list of recipients. The serializer
    ''' writes dmRecipients, then dmEnvelope, then dmFiles, in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tMultipleMessageCreateInput
        
        Private dmRecipientsField() As tRecipients
        
        Private dmEnvelopeField As tMultipleMessageCreateInputDmEnvelope
        
        Private dmFilesField() As tFilesArrayDmFile
        
        ''' <summary>
        ''' Each entry becomes a dmRecipient element inside a dmRecipients wrapper. IsNullable false
        ''' means entries are never written with xsi:nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("dmRecipient", IsNullable:=false)>  _
        Public Property dmRecipients() As tRecipients()
            Get
                Return Me.dmRecipientsField
            End Get
            Set
                Me.dmRecipientsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Typed as the derived envelope so that the dmType attribute travels with the shared
        ''' envelope elements.
        ''' </summary>
        Public Property dmEnvelope() As tMultipleMessageCreateInputDmEnvelope
            Get
                Return Me.dmEnvelopeField
            End Get
            Set
                Me.dmEnvelopeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each item becomes a dmFile element. Its content comes from tFile.Item, and its metadata
        ''' are written as attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("dmFile", IsNullable:=false)>  _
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
    ''' AnonymousType true means this class has no named schema type. It describes the inline type
    ''' of the dmEnvelope element and extends tMultipleMessageEnvelopeSub by one attribute. Base
    ''' members are serialized before this class's own members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://isds.czechpoint.cz/v20"),  _
     System.SerializableAttribute()>  _
    Public Class tMultipleMessageCreateInputDmEnvelope
        Inherits tMultipleMessageEnvelopeSub
        
        Private dmTypeField As String
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmType() As String
            Get
                Return Me.dmTypeField
            End Get
            Set
                Me.dmTypeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Inline type of a dmFile element. It inherits the content choice from tFile and adds six
    ''' attributes describing the file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tFilesArrayDmFile
        Inherits tFile
        
        Private dmMimeTypeField As String
        
        Private dmFileMetaTypeField As tFilesArrayDmFileDmFileMetaType
        
        Private dmFileGuidField As String
        
        Private dmUpFileGuidField As String
        
        Private dmFileDescrField As String
        
        Private dmFormatField As String
        
        ''' <summary>
        ''' Like the other attributes here, a Nothing value leaves it off the dmFile start tag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmMimeType() As String
            Get
                Return Me.dmMimeTypeField
            End Get
            Set
                Me.dmMimeTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmFileMetaType() As tFilesArrayDmFileDmFileMetaType
            Get
                Return Me.dmFileMetaTypeField
            End Get
            Set
                Me.dmFileMetaTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain string with no format check in this class, written as an attribute when it is not
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmFileGuid() As String
            Get
                Return Me.dmFileGuidField
            End Get
            Set
                Me.dmFileGuidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Also an unchecked string attribute, omitted when it is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmUpFileGuid() As String
            Get
                Return Me.dmUpFileGuidField
            End Get
            Set
                Me.dmUpFileGuidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmFileDescr() As String
            Get
                Return Me.dmFileDescrField
            End Get
            Set
                Me.dmFileDescrField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmFormat() As String
            Get
                Return Me.dmFormatField
            End Get
            Set
                Me.dmFormatField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Base for file entries whose content is one of two alternative elements, chosen by the
    ''' runtime type of Item.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tFile
        
        Private itemField As Object
        
        ''' <summary>
        ''' The serializer picks the element name from the object's type. A Byte() is written as
        ''' base64 under dmEncodedContent, and a System.Xml.XmlElement is embedded under
        ''' dmXMLContent. On reading, whichever element arrives decides the type stored here. Any
        ''' other type makes serialization throw InvalidOperationException, and Nothing writes
        ''' neither element. Callers test the type, for example TypeOf f.Item Is Byte(), before
        ''' casting.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("dmEncodedContent", GetType(Byte()), DataType:="base64Binary"),  _
         System.Xml.Serialization.XmlElementAttribute("dmXMLContent", GetType(System.Xml.XmlElement))>  _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response carrying signature bytes and the call status.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tSignedMessDownOutput
        
        Private dmSignatureField() As Byte
        
        Private dmStatusField As tStatus
        
        ''' <summary>
        ''' Not nullable, so a Nothing array omits the element; a filled array is sent as base64.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property dmSignature() As Byte()
            Get
                Return Me.dmSignatureField
            End Get
            Set
                Me.dmSignatureField = value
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
    ''' Holds an algorithm name and a digest value in one element, for example &lt;dmHash
    ''' algorithm="…"&gt;base64 text&lt;/dmHash&gt;.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tHash
        
        Private algorithmField As String
        
        Private valueField() As Byte
        
        ''' <summary>
        ''' Written as an attribute, so Nothing leaves it off the element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property algorithm() As String
            Get
                Return Me.algorithmField
            End Get
            Set
                Me.algorithmField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText makes the bytes the element's own text content rather than a child element,
        ''' encoded as base64.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute(DataType:="base64Binary")>  _
        Public Property Value() As Byte()
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Returned message record: dmDm, a tHash, dmQTimestamp bytes, two optional times, a status
    ''' number, an attachment size and a dmType attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tReturnedMessage
        
        Private dmDmField As tReturnedMessageDmDm
        
        Private dmHashField As tHash
        
        Private dmQTimestampField() As Byte
        
        ''' <summary>
        ''' Nothing means no time is known. Because of IsNullable, the element is still written, as
        ''' nil.
        ''' </summary>
        Private dmDeliveryTimeField As System.Nullable(Of Date)
        
        Private dmAcceptanceTimeField As System.Nullable(Of Date)
        
        Private dmMessageStatusField As String
        
        Private dmAttachmentSizeField As String
        
        Private dmTypeField As String
        
        Public Property dmDm() As tReturnedMessageDmDm
            Get
                Return Me.dmDmField
            End Get
            Set
                Me.dmDmField = value
            End Set
        End Property
        
        Public Property dmHash() As tHash
            Get
                Return Me.dmHashField
            End Get
            Set
                Me.dmHashField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Base64 bytes; Nothing is written as a nil element rather than omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true)>  _
        Public Property dmQTimestamp() As Byte()
            Get
                Return Me.dmQTimestampField
            End Get
            Set
                Me.dmQTimestampField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike dmValidTo, no DataType is set, so both date and time of day are written as
        ''' xsd:dateTime.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmDeliveryTime() As System.Nullable(Of Date)
            Get
                Return Me.dmDeliveryTimeField
            End Get
            Set
                Me.dmDeliveryTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dmAcceptanceTime() As System.Nullable(Of Date)
            Get
                Return Me.dmAcceptanceTimeField
            End Get
            Set
                Me.dmAcceptanceTimeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Integer-typed text without IsNullable, so Nothing omits the element. Numeric comparisons
        ''' need a parse first, for example Integer.Parse(m.dmMessageStatus).
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer")>  _
        Public Property dmMessageStatus() As String
            Get
                Return Me.dmMessageStatusField
            End Get
            Set
                Me.dmMessageStatusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Integer-typed text that is nullable, so Nothing is written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dmAttachmentSize() As String
            Get
                Return Me.dmAttachmentSizeField
            End Get
            Set
                Me.dmAttachmentSizeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' An attribute on the message element, omitted when it is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property dmType() As String
            Get
                Return Me.dmTypeField
            End Get
            Set
                Me.dmTypeField = value
            End Set
        End Property
    End Class
    
End Namespace

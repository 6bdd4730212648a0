' Wraps a SOAP service as a client class and defines the XML request and response shapes it
' exchanges. DataBoxAccess gives each of its four operations three entry points: a blocking call
' that returns results(0) cast to the response type, an async call that queues the request with a
' cached callback, and a private handler that turns the completion into a typed public event.
' Every response class pairs its payload with a tDbReqStatus block. The shadowed Url and
' UseDefaultCredentials properties share one flag that decides whether moving away from a
' localhost URL clears default credentials. Completed events fire only for handlers attached
' before the call finishes.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ISDS_Access
    
    ''' <summary>
    ''' The binding name and namespace given here must match the service description. Each operation
    ''' below uses document/literal with Bare parameters, so the single argument object is
    ''' serialized directly as the body element named in its XmlElement attribute, with no wrapper
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DataBoxAccessBinding", [Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class DataBoxAccess
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the completion delegate for the async GetOwnerInfoFromLogin call. It stays Nothing
        ''' until the first async call, which creates it, and every later call reuses that same
        ''' instance. The next three fields follow the same pattern for their own operations.
        ''' </summary>
        Private GetOwnerInfoFromLoginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUserInfoFromLoginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChangeISDSPasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetPasswordInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Becomes True whenever a caller assigns UseDefaultCredentials, and also when the
        ''' constructor finds a non-local URL. It stays False only when the constructor itself
        ''' switched credentials on for a localhost URL. The Url setter reads it to decide whether
        ''' that automatic choice may be undone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Sets the endpoint from application settings and then decides credentials. The Url is
        ''' assigned first because the local check below inspects the URL that was just set.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' This goes through the shadowed Url setter. The reset branch there cannot fire yet,
            ' because the flag still holds its default of False and the check looks at the URL
            ' held before this assignment.
            Me.Url = My.MySettings.Default.ISDS_ISDS_Access_DataBoxAccess
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment runs through the shadowed setter, which sets the flag to True.
                ' The next line must come after it to put the flag back to False and mark the
                ' choice as automatic.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is set to True, so later Url changes never
                ' touch the credential setting.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the credential choice
                ' was automatic, and the new URL is not local. Moving from one local URL to
                ' another keeps default credentials on.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to MyBase rather than Me because the shadowed setter would set the
                    ' flag to True and make the change look like a caller's decision.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The URL is stored only after the check, because the check needs the old value in
                ' MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment from outside, even False, marks the
        ''' credential choice as explicit. After that, the Url setter never overrides it.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by the matching private handler when an async call finishes, whether it
        ''' succeeded, failed or was cancelled. A handler attached after completion misses that
        ''' result. The next three events follow the same pattern.
        ''' </summary>
        Public Event GetOwnerInfoFromLoginCompleted As GetOwnerInfoFromLoginCompletedEventHandler
        
        Public Event GetUserInfoFromLoginCompleted As GetUserInfoFromLoginCompletedEventHandler
        
        Public Event ChangeISDSPasswordCompleted As ChangeISDSPasswordCompletedEventHandler
        
        Public Event GetPasswordInfoCompleted As GetPasswordInfoCompletedEventHandler
        
        ''' <summary>
        ''' Sends the tDummyInput as the GetOwnerInfoFromLogin body element and blocks until the
        ''' response arrives, then deserializes it into tGetOwnInfoOutput. A SOAP fault from the
        ''' server comes back as a SoapException from Invoke rather than as a status value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetOwnerInfoFromLogin(<System.Xml.Serialization.XmlElementAttribute("GetOwnerInfoFromLogin", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetOwnerInfoFromLogin1 As tDummyInput) As <System.Xml.Serialization.XmlElementAttribute("GetOwnerInfoFromLoginResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tGetOwnInfoOutput
            ' The base class finds the serialization settings for the call by this method name, so
            ' the string must stay identical to the name of the method that declares the
            ' attributes. results(0) holds the deserialized return element.
            Dim results() As Object = Me.Invoke("GetOwnerInfoFromLogin", New Object() {GetOwnerInfoFromLogin1})
            Return CType(results(0),tGetOwnInfoOutput)
        End Function
        
        ''' <summary>
        ''' Shortcut overload that passes Nothing as userState. With Nothing, the call cannot later
        ''' be singled out through CancelAsync.
        ''' </summary>
        Public Overloads Sub GetOwnerInfoFromLoginAsync(ByVal GetOwnerInfoFromLogin1 As tDummyInput)
            Me.GetOwnerInfoFromLoginAsync(GetOwnerInfoFromLogin1, Nothing)
        End Sub
        
        Public Overloads Sub GetOwnerInfoFromLoginAsync(ByVal GetOwnerInfoFromLogin1 As tDummyInput, ByVal userState As Object)
            ' The delegate is created on first use only, so repeated async calls share one
            ' callback instance.
            If (Me.GetOwnerInfoFromLoginOperationCompleted Is Nothing) Then
                Me.GetOwnerInfoFromLoginOperationCompleted = AddressOf Me.OnGetOwnerInfoFromLoginOperationCompleted
            End If
            ' Queues the request and returns at once. The base class later calls the cached
            ' delegate with an InvokeCompletedEventArgs on the synchronization context that was
            ' current when InvokeAsync was called. userState travels through unchanged so the
            ' caller can match each completion to its request.
            Me.InvokeAsync("GetOwnerInfoFromLogin", New Object() {GetOwnerInfoFromLogin1}, Me.GetOwnerInfoFromLoginOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the untyped completion into the typed event.
        ''' GetOwnerInfoFromLoginCompletedEvent is the hidden backing field that Visual Basic
        ''' creates for the event. If it is Nothing, no handler is attached, and the result is
        ''' dropped without building event arguments.
        ''' </summary>
        Private Sub OnGetOwnerInfoFromLoginOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetOwnerInfoFromLoginCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs to this callback, so the
                ' cast is expected to succeed. Results, Error, Cancelled and UserState are copied
                ' straight into the typed arguments.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetOwnerInfoFromLoginCompleted(Me, New GetOwnerInfoFromLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request shape as GetOwnerInfoFromLogin, a tDummyInput body, but the response is
        ''' tGetUserInfoOutput under the GetUserInfoFromLoginResponse element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetUserInfoFromLogin(<System.Xml.Serialization.XmlElementAttribute("GetUserInfoFromLogin", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetUserInfoFromLogin1 As tDummyInput) As <System.Xml.Serialization.XmlElementAttribute("GetUserInfoFromLoginResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tGetUserInfoOutput
            ' The string must match this method's name for the same reason as in
            ' GetOwnerInfoFromLogin.
            Dim results() As Object = Me.Invoke("GetUserInfoFromLogin", New Object() {GetUserInfoFromLogin1})
            Return CType(results(0),tGetUserInfoOutput)
        End Function
        
        Public Overloads Sub GetUserInfoFromLoginAsync(ByVal GetUserInfoFromLogin1 As tDummyInput)
            Me.GetUserInfoFromLoginAsync(GetUserInfoFromLogin1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same async pattern as GetOwnerInfoFromLoginAsync, using its own cached
        ''' delegate and event.
        ''' </summary>
        Public Overloads Sub GetUserInfoFromLoginAsync(ByVal GetUserInfoFromLogin1 As tDummyInput, ByVal userState As Object)
            If (Me.GetUserInfoFromLoginOperationCompleted Is Nothing) Then
                Me.GetUserInfoFromLoginOperationCompleted = AddressOf Me.OnGetUserInfoFromLoginOperationCompleted
            End If
            Me.InvokeAsync("GetUserInfoFromLogin", New Object() {GetUserInfoFromLogin1}, Me.GetUserInfoFromLoginOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUserInfoFromLoginCompleted only when a handler is attached. Its Results array
        ''' holds one element, the tGetUserInfoOutput.
        ''' </summary>
        Private Sub OnGetUserInfoFromLoginOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserInfoFromLoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserInfoFromLoginCompleted(Me, New GetUserInfoFromLoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends the old and new password in a tChngPasswInput body. The reply is a
        ''' tReqStatusOutput that carries only a status block, so the outcome has to be read from
        ''' dbStatus.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ChangeISDSPassword(<System.Xml.Serialization.XmlElementAttribute("ChangeISDSPassword", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal ChangeISDSPassword1 As tChngPasswInput) As <System.Xml.Serialization.XmlElementAttribute("ChangeISDSPasswordResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tReqStatusOutput
            ' The string must match this method's name for the same reason as in
            ' GetOwnerInfoFromLogin.
            Dim results() As Object = Me.Invoke("ChangeISDSPassword", New Object() {ChangeISDSPassword1})
            Return CType(results(0),tReqStatusOutput)
        End Function
        
        Public Overloads Sub ChangeISDSPasswordAsync(ByVal ChangeISDSPassword1 As tChngPasswInput)
            Me.ChangeISDSPasswordAsync(ChangeISDSPassword1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same async pattern as the other operations. The password object is held in
        ''' the argument array until the request is serialized.
        ''' </summary>
        Public Overloads Sub ChangeISDSPasswordAsync(ByVal ChangeISDSPassword1 As tChngPasswInput, ByVal userState As Object)
            If (Me.ChangeISDSPasswordOperationCompleted Is Nothing) Then
                Me.ChangeISDSPasswordOperationCompleted = AddressOf Me.OnChangeISDSPasswordOperationCompleted
            End If
            Me.InvokeAsync("ChangeISDSPassword", New Object() {ChangeISDSPassword1}, Me.ChangeISDSPasswordOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ChangeISDSPasswordCompleted only when a handler is attached. Check Error before
        ''' reading the status.
        ''' </summary>
        Private Sub OnChangeISDSPasswordOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangeISDSPasswordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangeISDSPasswordCompleted(Me, New ChangeISDSPasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a tDummyInput body and returns tGetPasswInfoOutput, whose expiry date may be
        ''' absent or nil.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetPasswordInfo(<System.Xml.Serialization.XmlElementAttribute("GetPasswordInfo", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetPasswordInfo1 As tDummyInput) As <System.Xml.Serialization.XmlElementAttribute("GetPasswordInfoResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tGetPasswInfoOutput
            ' The string must match this method's name for the same reason as in
            ' GetOwnerInfoFromLogin.
            Dim results() As Object = Me.Invoke("GetPasswordInfo", New Object() {GetPasswordInfo1})
            Return CType(results(0),tGetPasswInfoOutput)
        End Function
        
        Public Overloads Sub GetPasswordInfoAsync(ByVal GetPasswordInfo1 As tDummyInput)
            Me.GetPasswordInfoAsync(GetPasswordInfo1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same async pattern as the other operations, with its own cached delegate.
        ''' </summary>
        Public Overloads Sub GetPasswordInfoAsync(ByVal GetPasswordInfo1 As tDummyInput, ByVal userState As Object)
            If (Me.GetPasswordInfoOperationCompleted Is Nothing) Then
                Me.GetPasswordInfoOperationCompleted = AddressOf Me.OnGetPasswordInfoOperationCompleted
            End If
            Me.InvokeAsync("GetPasswordInfo", New Object() {GetPasswordInfo1}, Me.GetPasswordInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetPasswordInfoCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnGetPasswordInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetPasswordInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetPasswordInfoCompleted(Me, New GetPasswordInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes straight to the base class. It cancels the pending async call started with this
        ''' same userState object, and that call's completion event then reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Uri.Port fills in the scheme's default port when none is written, so http and https
            ' URLs without a port never pass this check.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Placeholder body sent by the three operations that carry no real request data. It holds one
    ''' optional string. Because no IsNullable flag is set, a Nothing value leaves the element out
    ''' entirely.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tDummyInput
        
        Private dbDummyField As String
        
        Public Property dbDummy() As String
            Get
                Return Me.dbDummyField
            End Get
            Set
                Me.dbDummyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response of GetPasswordInfo: an optional expiry date plus the status block.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tGetPasswInfoOutput
        
        Private pswExpDateField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Backs pswExpDateSpecified. The serializer reads it, so the field must be kept in step
        ''' with pswExpDate when a response object is built by hand.
        ''' </summary>
        Private pswExpDateFieldSpecified As Boolean
        
        Private dbStatusField As tDbReqStatus
        
        ''' <summary>
        ''' Marked IsNullable, so the element may arrive as xsi:nil, which leaves the Nullable empty
        ''' rather than failing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pswExpDate() As System.Nullable(Of Date)
            Get
                Return Me.pswExpDateField
            End Get
            Set
                Me.pswExpDateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer treats a Boolean named after a member plus Specified as that member's
        ''' presence flag. When reading, it sets this to True if the element was present. When
        ''' writing, pswExpDate is left out while this is False, even if a date is set.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pswExpDateSpecified() As Boolean
            Get
                Return Me.pswExpDateFieldSpecified
            End Get
            Set
                Me.pswExpDateFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Status block for this call. Read it before trusting pswExpDate.
        ''' </summary>
        Public Property dbStatus() As tDbReqStatus
            Get
                Return Me.dbStatusField
            End Get
            Set
                Me.dbStatusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Status block that every response in this file carries. The code, message and reference
    ''' number are kept as raw strings, so any success test has to compare the code text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tDbReqStatus
        
        Private dbStatusCodeField As String
        
        Private dbStatusMessageField As String
        
        Private dbStatusRefNumberField As String
        
        Public Property dbStatusCode() As String
            Get
                Return Me.dbStatusCodeField
            End Get
            Set
                Me.dbStatusCodeField = value
            End Set
        End Property
        
        Public Property dbStatusMessage() As String
            Get
                Return Me.dbStatusMessageField
            End Get
            Set
                Me.dbStatusMessageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This is the only nillable member of the status block, so it may arrive as xsi:nil and
        ''' read back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbStatusRefNumber() As String
            Get
                Return Me.dbStatusRefNumberField
            End Get
            Set
                Me.dbStatusRefNumberField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response of ChangeISDSPassword. It carries no payload, only the status block.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tReqStatusOutput
        
        Private dbStatusField As tDbReqStatus
        
        Public Property dbStatus() As tDbReqStatus
            Get
                Return Me.dbStatusField
            End Get
            Set
                Me.dbStatusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Request body of ChangeISDSPassword. Both strings are written as plain elements in the SOAP
    ''' body. Since neither is marked nillable, a Nothing value drops its element instead of sending
    ''' nil.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tChngPasswInput
        
        Private dbOldPasswordField As String
        
        Private dbNewPasswordField As String
        
        Public Property dbOldPassword() As String
            Get
                Return Me.dbOldPasswordField
            End Get
            Set
                Me.dbOldPasswordField = value
            End Set
        End Property
        
        Public Property dbNewPassword() As String
            Get
                Return Me.dbNewPasswordField
            End Get
            Set
                Me.dbNewPasswordField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Payload of GetUserInfoFromLogin. Every member is a nillable element, so any of them may come
    ''' back as Nothing. XmlSerializer writes elements in declaration order, so moving a property
    ''' changes the element order sent on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tDbUserInfo
        
        Private pnFirstNameField As String
        
        Private pnMiddleNameField As String
        
        Private pnLastNameField As String
        
        Private pnLastNameAtBirthField As String
        
        Private adCityField As String
        
        Private adStreetField As String
        
        Private adNumberInStreetField As String
        
        Private adNumberInMunicipalityField As String
        
        Private adZipCodeField As String
        
        Private adStateField As String
        
        Private biDateField As System.Nullable(Of Date)
        
        Private userIDField As String
        
        Private userTypeField As System.Nullable(Of tUserType)
        
        Private userPrivilsField As System.Nullable(Of Long)
        
        Private icField As String
        
        Private firmNameField As String
        
        Private caStreetField As String
        
        Private caCityField As String
        
        Private caZipCodeField As String
        
        Private caStateField As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnFirstName() As String
            Get
                Return Me.pnFirstNameField
            End Get
            Set
                Me.pnFirstNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnMiddleName() As String
            Get
                Return Me.pnMiddleNameField
            End Get
            Set
                Me.pnMiddleNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnLastName() As String
            Get
                Return Me.pnLastNameField
            End Get
            Set
                Me.pnLastNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnLastNameAtBirth() As String
            Get
                Return Me.pnLastNameAtBirthField
            End Get
            Set
                Me.pnLastNameAtBirthField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adCity() As String
            Get
                Return Me.adCityField
            End Get
            Set
                Me.adCityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adStreet() As String
            Get
                Return Me.adStreetField
            End Get
            Set
                Me.adStreetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adNumberInStreet() As String
            Get
                Return Me.adNumberInStreetField
            End Get
            Set
                Me.adNumberInStreetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adNumberInMunicipality() As String
            Get
                Return Me.adNumberInMunicipalityField
            End Get
            Set
                Me.adNumberInMunicipalityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adZipCode() As String
            Get
                Return Me.adZipCodeField
            End Get
            Set
                Me.adZipCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adState() As String
            Get
                Return Me.adStateField
            End Get
            Set
                Me.adStateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataType date maps the value to xs:date, so only the calendar date is serialized and any
        ''' time part is dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
        Public Property biDate() As System.Nullable(Of Date)
            Get
                Return Me.biDateField
            End Get
            Set
                Me.biDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property userID() As String
            Get
                Return Me.userIDField
            End Get
            Set
                Me.userIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The element text is mapped onto tUserType members by name during deserialization. Nil
        ''' leaves the Nullable empty.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property userType() As System.Nullable(Of tUserType)
            Get
                Return Me.userTypeField
            End Get
            Set
                Me.userTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Read as a raw 64-bit number. Nil leaves it empty.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property userPrivils() As System.Nullable(Of Long)
            Get
                Return Me.userPrivilsField
            End Get
            Set
                Me.userPrivilsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ic() As String
            Get
                Return Me.icField
            End Get
            Set
                Me.icField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property firmName() As String
            Get
                Return Me.firmNameField
            End Get
            Set
                Me.firmNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property caStreet() As String
            Get
                Return Me.caStreetField
            End Get
            Set
                Me.caStreetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property caCity() As String
            Get
                Return Me.caCityField
            End Get
            Set
                Me.caCityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property caZipCode() As String
            Get
                Return Me.caZipCodeField
            End Get
            Set
                Me.caZipCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property caState() As String
            Get
                Return Me.caStateField
            End Get
            Set
                Me.caStateField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response of GetUserInfoFromLogin: the user block plus the status block. Either may be
    ''' Nothing when its element is missing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tGetUserInfoOutput
        
        Private dbUserInfoField As tDbUserInfo
        
        Private dbStatusField As tDbReqStatus
        
        Public Property dbUserInfo() As tDbUserInfo
            Get
                Return Me.dbUserInfoField
            End Get
            Set
                Me.dbUserInfoField = value
            End Set
        End Property
        
        Public Property dbStatus() As tDbReqStatus
            Get
                Return Me.dbStatusField
            End Get
            Set
                Me.dbStatusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Payload of GetOwnerInfoFromLogin. As with tDbUserInfo, every member is a nillable element,
    ''' and declaration order defines the element order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tDbOwnerInfo
        
        Private dbIDField As String
        
        Private dbTypeField As System.Nullable(Of tDbType)
        
        Private icField As String
        
        Private pnFirstNameField As String
        
        Private pnMiddleNameField As String
        
        Private pnLastNameField As String
        
        Private pnLastNameAtBirthField As String
        
        Private firmNameField As String
        
        Private biDateField As System.Nullable(Of Date)
        
        Private biCityField As String
        
        Private biCountyField As String
        
        Private biStateField As String
        
        Private adCityField As String
        
        Private adStreetField As String
        
        Private adNumberInStreetField As String
        
        Private adNumberInMunicipalityField As String
        
        Private adZipCodeField As String
        
        Private adStateField As String
        
        Private nationalityField As String
        
        Private emailField As String
        
        Private telNumberField As String
        
        Private identifierField As String
        
        Private registryCodeField As String
        
        Private dbStateField As String
        
        Private dbEffectiveOVMField As System.Nullable(Of Boolean)
        
        Private dbOpenAddressingField As System.Nullable(Of Boolean)
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbID() As String
            Get
                Return Me.dbIDField
            End Get
            Set
                Me.dbIDField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbType() As System.Nullable(Of tDbType)
            Get
                Return Me.dbTypeField
            End Get
            Set
                Me.dbTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ic() As String
            Get
                Return Me.icField
            End Get
            Set
                Me.icField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnFirstName() As String
            Get
                Return Me.pnFirstNameField
            End Get
            Set
                Me.pnFirstNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnMiddleName() As String
            Get
                Return Me.pnMiddleNameField
            End Get
            Set
                Me.pnMiddleNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnLastName() As String
            Get
                Return Me.pnLastNameField
            End Get
            Set
                Me.pnLastNameField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property pnLastNameAtBirth() As String
            Get
                Return Me.pnLastNameAtBirthField
            End Get
            Set
                Me.pnLastNameAtBirthField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property firmName() As String
            Get
                Return Me.firmNameField
            End Get
            Set
                Me.firmNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as xs:date, so the time of day is not carried.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date", IsNullable:=true)>  _
        Public Property biDate() As System.Nullable(Of Date)
            Get
                Return Me.biDateField
            End Get
            Set
                Me.biDateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property biCity() As String
            Get
                Return Me.biCityField
            End Get
            Set
                Me.biCityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property biCounty() As String
            Get
                Return Me.biCountyField
            End Get
            Set
                Me.biCountyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property biState() As String
            Get
                Return Me.biStateField
            End Get
            Set
                Me.biStateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adCity() As String
            Get
                Return Me.adCityField
            End Get
            Set
                Me.adCityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adStreet() As String
            Get
                Return Me.adStreetField
            End Get
            Set
                Me.adStreetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adNumberInStreet() As String
            Get
                Return Me.adNumberInStreetField
            End Get
            Set
                Me.adNumberInStreetField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adNumberInMunicipality() As String
            Get
                Return Me.adNumberInMunicipalityField
            End Get
            Set
                Me.adNumberInMunicipalityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adZipCode() As String
            Get
                Return Me.adZipCodeField
            End Get
            Set
                Me.adZipCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property adState() As String
            Get
                Return Me.adStateField
            End Get
            Set
                Me.adStateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property nationality() As String
            Get
                Return Me.nationalityField
            End Get
            Set
                Me.nationalityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property telNumber() As String
            Get
                Return Me.telNumberField
            End Get
            Set
                Me.telNumberField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property identifier() As String
            Get
                Return Me.identifierField
            End Get
            Set
                Me.identifierField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property registryCode() As String
            Get
                Return Me.registryCodeField
            End Get
            Set
                Me.registryCodeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Declared as String because XmlSerializer maps xs:integer, which has no size limit, to
        ''' text. Callers must parse the value themselves and handle Nothing when the element is
        ''' nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", IsNullable:=true)>  _
        Public Property dbState() As String
            Get
                Return Me.dbStateField
            End Get
            Set
                Me.dbStateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nullable Boolean so that a nil element stays distinct from an explicit false. The next
        ''' property works the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbEffectiveOVM() As System.Nullable(Of Boolean)
            Get
                Return Me.dbEffectiveOVMField
            End Get
            Set
                Me.dbEffectiveOVMField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property dbOpenAddressing() As System.Nullable(Of Boolean)
            Get
                Return Me.dbOpenAddressingField
            End Get
            Set
                Me.dbOpenAddressingField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Response of GetOwnerInfoFromLogin: the owner block plus the status block.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class tGetOwnInfoOutput
        
        Private dbOwnerInfoField As tDbOwnerInfo
        
        Private dbStatusField As tDbReqStatus
        
        Public Property dbOwnerInfo() As tDbOwnerInfo
            Get
                Return Me.dbOwnerInfoField
            End Get
            Set
                Me.dbOwnerInfoField = value
            End Set
        End Property
        
        Public Property dbStatus() As tDbReqStatus
            Get
                Return Me.dbStatusField
            End Get
            Set
                Me.dbStatusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Typed completion arguments for GetOwnerInfoFromLoginAsync. The base class holds Error,
    ''' Cancelled and UserState, and this class adds the results array from the call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetOwnerInfoFromLoginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly, in practice the client's completion handler,
        ''' creates these arguments. The results array is stored as passed, without copying.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As tGetOwnInfoOutput
            Get
                ' Throws if the call failed, wrapping Error in a TargetInvocationException, or
                ' throws InvalidOperationException if the call was cancelled. Check Error and
                ' Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                ' The async path fills results the same way as the blocking call, with the
                ' response at index 0.
                Return CType(Me.results(0),tGetOwnInfoOutput)
            End Get
        End Property
    End Class
    
End Namespace

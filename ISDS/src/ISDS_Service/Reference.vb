' A SOAP-over-HTTP client for a message service, plus the input classes for its CreateMessage
' call. Each of the eight operations has a blocking method that calls Invoke and casts the first
' result, and two Async overloads that call InvokeAsync with a cached callback; that callback
' raises the matching Completed event. The constructor reads the endpoint address from application
' settings and turns on default credentials only for a localhost address on port 1024 or above.
' The shadowed Url and UseDefaultCredentials properties share one flag, so a later move to a
' remote address undoes that automatic choice unless the caller set credentials.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ISDS_Service
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="dmOperationsBinding", [Namespace]:="http://isds.czechpoint.cz/v20"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(tMessageEnvelopeSub)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(tMultipleMessageEnvelopeSub)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(tFile))>  _
    Partial Public Class dmOperationsWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field caches the delegate handed to InvokeAsync. It stays
        ''' Nothing until the first Async call of its operation, is then bound once to the matching
        ''' On...OperationCompleted method, and is reused by every later call of that operation.
        ''' </summary>
        Private CreateMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MessageDownloadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SignedMessageDownloadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SignedSentMessageDownloadOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This callback raises an event that carries no result, because DummyOperation is one-way
        ''' and its completion reports only error, cancellation and user state.
        ''' </summary>
        Private DummyOperationOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CreateMultipleMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AuthenticateMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ResignISDSDocumentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only while the constructor's own credential choice for a local address is in
        ''' force. Any assignment through the shadowed UseDefaultCredentials property sets it to
        ''' True. The Url setter reads it to decide whether moving away from a local address should
        ''' switch default credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter below, not the base one. The flag
            ' is still False here, so that setter's check depends only on whatever MyBase.Url held
            ' before this line.
            Me.Url = My.MySettings.Default.ISDS_ISDS_Service_dmOperationsWebService
            ' A local address on a high port gets default credentials automatically. This
            ' assignment goes through the shadowed property, which sets the flag to True, so the
            ' next line must come after it to mark the choice as automatic.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Resetting the flag after the assignment keeps the choice revocable. If this line
                ' were dropped, a later switch to a remote Url would leave default credentials on.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local address nothing was chosen automatically, so marking the flag
                ' True stops the Url setter from ever clearing credentials the caller sets later.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when all three hold: the current address is local,
                ' the constructor's automatic choice is still in force, and the new address is not
                ' local. For example, built with localhost port 8080, then given a remote host,
                ' default credentials go off. Given localhost port 80 instead, they also go off,
                ' because ports below 1024 do not count as local.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writing the base property directly, not the shadowed one, leaves the flag at
                    ' False, so this step does not count as an explicit caller choice.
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
                ' Any caller assignment, True or False, makes the current value final as far as
                ' the Url setter is concerned.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event CreateMessageCompleted As CreateMessageCompletedEventHandler
        
        '''<remarks/>
        Public Event MessageDownloadCompleted As MessageDownloadCompletedEventHandler
        
        '''<remarks/>
        Public Event SignedMessageDownloadCompleted As SignedMessageDownloadCompletedEventHandler
        
        '''<remarks/>
        Public Event SignedSentMessageDownloadCompleted As SignedSentMessageDownloadCompletedEventHandler
        
        '''<remarks/>
        Public Event DummyOperationCompleted As DummyOperationCompletedEventHandler
        
        '''<remarks/>
        Public Event CreateMultipleMessageCompleted As CreateMultipleMessageCompletedEventHandler
        
        '''<remarks/>
        Public Event AuthenticateMessageCompleted As AuthenticateMessageCompletedEventHandler
        
        '''<remarks/>
        Public Event ResignISDSDocumentCompleted As ResignISDSDocumentCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateMessage(<System.Xml.Serialization.XmlElementAttribute("CreateMessage", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal CreateMessage1 As tMessageCreateInput) As <System.Xml.Serialization.XmlElementAttribute("CreateMessageResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tMessageCreateOutput
            ' Invoke finds this method's SOAP metadata by the name given, serializes the argument
            ' as the bare CreateMessage element, posts the request and deserializes the response.
            ' results(0) is the CreateMessageResponse element. A SOAP fault or transport failure
            ' comes back as an exception from Invoke, not as a return value.
            Dim results() As Object = Me.Invoke("CreateMessage", New Object() {CreateMessage1})
            Return CType(results(0),tMessageCreateOutput)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateMessageAsync(ByVal CreateMessage1 As tMessageCreateInput)
            ' This overload supplies Nothing as the user state, so completion handlers cannot tell
            ' concurrent calls apart by state.
            Me.CreateMessageAsync(CreateMessage1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateMessageAsync(ByVal CreateMessage1 As tMessageCreateInput, ByVal userState As Object)
            ' The delegate is created lazily on the first Async call and then reused. There is no
            ' locking, so two threads making their first call together may each assign an
            ' equivalent delegate.
            If (Me.CreateMessageOperationCompleted Is Nothing) Then
                Me.CreateMessageOperationCompleted = AddressOf Me.OnCreateMessageOperationCompleted
            End If
            ' InvokeAsync returns at once. When the call finishes, the cached callback receives an
            ' InvokeCompletedEventArgs that holds the results array, any error, the cancelled flag
            ' and the userState passed here.
            Me.InvokeAsync("CreateMessage", New Object() {CreateMessage1}, Me.CreateMessageOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateMessageOperationCompleted(ByVal arg As Object)
            ' CreateMessageCompletedEvent is the backing delegate that Visual Basic creates for
            ' the event. Testing it skips building event arguments when no handler is attached, so
            ' an unobserved completion, including its error, is dropped silently.
            If (Not (Me.CreateMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array is passed on. Any error or cancellation travels in the
                ' event arguments instead of being thrown on the completion thread.
                RaiseEvent CreateMessageCompleted(Me, New CreateMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function MessageDownload(<System.Xml.Serialization.XmlElementAttribute("MessageDownload", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal MessageDownload1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("MessageDownloadResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tMessDownOutput
            ' The same request and response path as CreateMessage, with a tIDMessInput request and
            ' a tMessDownOutput response, both bare elements.
            Dim results() As Object = Me.Invoke("MessageDownload", New Object() {MessageDownload1})
            Return CType(results(0),tMessDownOutput)
        End Function
        
        '''<remarks/>
        Public Overloads Sub MessageDownloadAsync(ByVal MessageDownload1 As tIDMessInput)
            Me.MessageDownloadAsync(MessageDownload1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MessageDownloadAsync(ByVal MessageDownload1 As tIDMessInput, ByVal userState As Object)
            If (Me.MessageDownloadOperationCompleted Is Nothing) Then
                Me.MessageDownloadOperationCompleted = AddressOf Me.OnMessageDownloadOperationCompleted
            End If
            ' Completion reaches OnMessageDownloadOperationCompleted, which raises
            ' MessageDownloadCompleted only when a handler is attached.
            Me.InvokeAsync("MessageDownload", New Object() {MessageDownload1}, Me.MessageDownloadOperationCompleted, userState)
        End Sub
        
        Private Sub OnMessageDownloadOperationCompleted(ByVal arg As Object)
            If (Not (Me.MessageDownloadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MessageDownloadCompleted(Me, New MessageDownloadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function SignedMessageDownload(<System.Xml.Serialization.XmlElementAttribute("SignedMessageDownload", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal SignedMessageDownload1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("SignedMessageDownloadResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tSignedMessDownOutput
            ' Takes the same input type as MessageDownload but returns tSignedMessDownOutput, and
            ' the response element is SignedMessageDownloadResponse.
            Dim results() As Object = Me.Invoke("SignedMessageDownload", New Object() {SignedMessageDownload1})
            Return CType(results(0),tSignedMessDownOutput)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SignedMessageDownloadAsync(ByVal SignedMessageDownload1 As tIDMessInput)
            Me.SignedMessageDownloadAsync(SignedMessageDownload1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SignedMessageDownloadAsync(ByVal SignedMessageDownload1 As tIDMessInput, ByVal userState As Object)
            If (Me.SignedMessageDownloadOperationCompleted Is Nothing) Then
                Me.SignedMessageDownloadOperationCompleted = AddressOf Me.OnSignedMessageDownloadOperationCompleted
            End If
            Me.InvokeAsync("SignedMessageDownload", New Object() {SignedMessageDownload1}, Me.SignedMessageDownloadOperationCompleted, userState)
        End Sub
        
        Private Sub OnSignedMessageDownloadOperationCompleted(ByVal arg As Object)
            If (Not (Me.SignedMessageDownloadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SignedMessageDownloadCompleted(Me, New SignedMessageDownloadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function SignedSentMessageDownload(<System.Xml.Serialization.XmlElementAttribute("SignedSentMessageDownload", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal SignedSentMessageDownload1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("SignedSentMessageDownloadResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tSignedMessDownOutput
            ' Shares the input and output types of SignedMessageDownload. Only the operation name
            ' and element names differ, so the two are easy to confuse when editing.
            Dim results() As Object = Me.Invoke("SignedSentMessageDownload", New Object() {SignedSentMessageDownload1})
            Return CType(results(0),tSignedMessDownOutput)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SignedSentMessageDownloadAsync(ByVal SignedSentMessageDownload1 As tIDMessInput)
            Me.SignedSentMessageDownloadAsync(SignedSentMessageDownload1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SignedSentMessageDownloadAsync(ByVal SignedSentMessageDownload1 As tIDMessInput, ByVal userState As Object)
            If (Me.SignedSentMessageDownloadOperationCompleted Is Nothing) Then
                Me.SignedSentMessageDownloadOperationCompleted = AddressOf Me.OnSignedSentMessageDownloadOperationCompleted
            End If
            Me.InvokeAsync("SignedSentMessageDownload", New Object() {SignedSentMessageDownload1}, Me.SignedSentMessageDownloadOperationCompleted, userState)
        End Sub
        
        Private Sub OnSignedSentMessageDownloadOperationCompleted(ByVal arg As Object)
            If (Not (Me.SignedSentMessageDownloadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SignedSentMessageDownloadCompleted(Me, New SignedSentMessageDownloadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", OneWay:=true, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Sub DummyOperation(<System.Xml.Serialization.XmlElementAttribute("DummyOperation", [Namespace]:="http://isds.czechpoint.cz/v20", IsNullable:=true)> ByVal DummyOperation1 As String)
            ' The method metadata marks this call one-way, so Invoke does not wait for a response
            ' body and no result is read. Because the element is declared nullable, a Nothing
            ' argument is sent as a nil element rather than left out.
            Me.Invoke("DummyOperation", New Object() {DummyOperation1})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DummyOperationAsync(ByVal DummyOperation1 As String)
            Me.DummyOperationAsync(DummyOperation1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DummyOperationAsync(ByVal DummyOperation1 As String, ByVal userState As Object)
            If (Me.DummyOperationOperationCompleted Is Nothing) Then
                Me.DummyOperationOperationCompleted = AddressOf Me.OnDummyOperationOperationCompleted
            End If
            ' The completion of this one-way call reports only that the request was sent, or an
            ' error or cancellation. It never reports a server reply.
            Me.InvokeAsync("DummyOperation", New Object() {DummyOperation1}, Me.DummyOperationOperationCompleted, userState)
        End Sub
        
        Private Sub OnDummyOperationOperationCompleted(ByVal arg As Object)
            If (Not (Me.DummyOperationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Plain AsyncCompletedEventArgs is used because there are no results to carry.
                ' Handlers check Error and Cancelled only.
                RaiseEvent DummyOperationCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function CreateMultipleMessage(<System.Xml.Serialization.XmlElementAttribute("CreateMultipleMessage", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal CreateMultipleMessage1 As tMultipleMessageCreateInput) As <System.Xml.Serialization.XmlElementAttribute("CreateMultipleMessageResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tMultipleMessageCreateOutput
            ' Sends a tMultipleMessageCreateInput and returns tMultipleMessageCreateOutput.
            ' Envelopes of type tMultipleMessageEnvelopeSub can be serialized as derived types
            ' because of the XmlInclude attributes on the class.
            Dim results() As Object = Me.Invoke("CreateMultipleMessage", New Object() {CreateMultipleMessage1})
            Return CType(results(0),tMultipleMessageCreateOutput)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CreateMultipleMessageAsync(ByVal CreateMultipleMessage1 As tMultipleMessageCreateInput)
            Me.CreateMultipleMessageAsync(CreateMultipleMessage1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreateMultipleMessageAsync(ByVal CreateMultipleMessage1 As tMultipleMessageCreateInput, ByVal userState As Object)
            If (Me.CreateMultipleMessageOperationCompleted Is Nothing) Then
                Me.CreateMultipleMessageOperationCompleted = AddressOf Me.OnCreateMultipleMessageOperationCompleted
            End If
            Me.InvokeAsync("CreateMultipleMessage", New Object() {CreateMultipleMessage1}, Me.CreateMultipleMessageOperationCompleted, userState)
        End Sub
        
        Private Sub OnCreateMultipleMessageOperationCompleted(ByVal arg As Object)
            If (Not (Me.CreateMultipleMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CreateMultipleMessageCompleted(Me, New CreateMultipleMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function AuthenticateMessage(<System.Xml.Serialization.XmlElementAttribute("AuthenticateMessage", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal AuthenticateMessage1 As tAuthenticateMessageInput) As <System.Xml.Serialization.XmlElementAttribute("AuthenticateMessageResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tAuthenticateMessageOutput
            ' The same blocking request and response path, with tAuthenticateMessageInput and
            ' tAuthenticateMessageOutput.
            Dim results() As Object = Me.Invoke("AuthenticateMessage", New Object() {AuthenticateMessage1})
            Return CType(results(0),tAuthenticateMessageOutput)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AuthenticateMessageAsync(ByVal AuthenticateMessage1 As tAuthenticateMessageInput)
            Me.AuthenticateMessageAsync(AuthenticateMessage1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AuthenticateMessageAsync(ByVal AuthenticateMessage1 As tAuthenticateMessageInput, ByVal userState As Object)
            If (Me.AuthenticateMessageOperationCompleted Is Nothing) Then
                Me.AuthenticateMessageOperationCompleted = AddressOf Me.OnAuthenticateMessageOperationCompleted
            End If
            Me.InvokeAsync("AuthenticateMessage", New Object() {AuthenticateMessage1}, Me.AuthenticateMessageOperationCompleted, userState)
        End Sub
        
        Private Sub OnAuthenticateMessageOperationCompleted(ByVal arg As Object)
            If (Not (Me.AuthenticateMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent AuthenticateMessageCompleted(Me, New AuthenticateMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ResignISDSDocument(<System.Xml.Serialization.XmlElementAttribute("Re-signISDSDocument", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal ResignISDSDocument1 As tResignDocInput) As <System.Xml.Serialization.XmlElementAttribute("Re-signISDSDocumentResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tResignDocOutput
            ' The first argument to Invoke must stay the method name, ResignISDSDocument, because
            ' Invoke uses it to find the metadata. The element sent on the wire is the hyphenated
            ' name set by the parameter attribute, so renaming the method requires changing this
            ' string as well.
            Dim results() As Object = Me.Invoke("ResignISDSDocument", New Object() {ResignISDSDocument1})
            Return CType(results(0),tResignDocOutput)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ResignISDSDocumentAsync(ByVal ResignISDSDocument1 As tResignDocInput)
            Me.ResignISDSDocumentAsync(ResignISDSDocument1, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ResignISDSDocumentAsync(ByVal ResignISDSDocument1 As tResignDocInput, ByVal userState As Object)
            If (Me.ResignISDSDocumentOperationCompleted Is Nothing) Then
                Me.ResignISDSDocumentOperationCompleted = AddressOf Me.OnResignISDSDocumentOperationCompleted
            End If
            ' Completion reaches OnResignISDSDocumentOperationCompleted, which wraps the results
            ' in ResignISDSDocumentCompletedEventArgs.
            Me.InvokeAsync("ResignISDSDocument", New Object() {ResignISDSDocument1}, Me.ResignISDSDocumentOperationCompleted, userState)
        End Sub
        
        Private Sub OnResignISDSDocumentOperationCompleted(ByVal arg As Object)
            If (Not (Me.ResignISDSDocumentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ResignISDSDocumentCompleted(Me, New ResignISDSDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Hands the userState to the base class so the pending Async call started with that
            ' same state object is cancelled. Its completion event then arrives with Cancelled
            ' set.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as local: the host must be localhost, compared
        ''' without regard to case, and the port must be 1024 or higher. Both the constructor and
        ''' the Url setter depend on this test.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing or empty address is never local, which keeps the Uri constructor below
            ' from running on it.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The address is parsed as an absolute URI, so a relative or malformed address makes
            ' this throw, and the exception reaches the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Only the host text is compared. For example, localhost on port 8080 returns True,
            ' localhost on port 80 returns False because 80 is below 1024, and a numeric loopback
            ' address on port 8080 returns False because its host text is not localhost.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Partial Public Class tMessageCreateInput
        
        ''' <summary>
        ''' Holds the message envelope, serialized as the dmEnvelope element. Its type derives from
        ''' tMessageEnvelopeSub, so the envelope fields come from that base class.
        ''' </summary>
        Private dmEnvelopeField As tMessageCreateInputDmEnvelope
        
        ''' <summary>
        ''' The attached files. The property maps this array to a dmFiles wrapper element that
        ''' contains one dmFile element per entry.
        ''' </summary>
        Private dmFilesField() As tFilesArrayDmFile
        
        '''<remarks/>
        Public Property dmEnvelope() As tMessageCreateInputDmEnvelope
            Get
                Return Me.dmEnvelopeField
            End Get
            Set
                Me.dmEnvelopeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("dmFile", IsNullable:=false)>  _
        Public Property dmFiles() As tFilesArrayDmFile()
            Get
                ' The array item attribute names each entry dmFile and disallows nil markers, so
                ' Nothing entries are not written as nil elements. The array is returned as the
                ' same reference, so changes made through it reach this object.
                Return Me.dmFilesField
            End Get
            Set
                Me.dmFilesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.2022"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Partial Public Class tMessageCreateInputDmEnvelope
        Inherits tMessageEnvelopeSub
    End Class
End Namespace

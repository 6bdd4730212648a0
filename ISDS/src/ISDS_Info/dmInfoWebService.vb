' Provides a SOAP client for a set of message operations (verifying, downloading envelopes,
' marking as downloaded, delivery info, sent and received message lists, delivery confirmation,
' state changes, author lookup and erasure), built on SoapHttpClientProtocol. Each operation comes
' in three parts: a blocking call that hands one request object to Invoke and casts the single
' result, a pair of Async overloads that start the same call through InvokeAsync, and a private
' handler that turns the finished call into a public Completed event. The async path shares one
' lazily created SendOrPostCallback field per operation. The constructor reads the endpoint from
' application settings, and the shadowed Url and UseDefaultCredentials properties share a flag so
' that default Windows credentials are switched on automatically for a localhost endpoint on a
' high port and switched off again only when the endpoint moves away from it and the caller never
' chose credentials.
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
    ''' The binding name ties the operation methods below to the dmInfoBinding binding.
    ''' DebuggerStepThrough makes the debugger step over these members rather than into them.
    ''' Because the class inherits SoapHttpClientProtocol, timeouts, proxies, cookies and client
    ''' certificates are configured through the inherited members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="dmInfoBinding", [Namespace]:="http://isds.czechpoint.cz/v20")>  _
    Public Class dmInfoWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field holds the delegate passed to InvokeAsync for one
        ''' operation. It stays Nothing until the first asynchronous call of that operation, and
        ''' that same delegate is reused for every later call.
        ''' </summary>
        Private VerifyMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MessageEnvelopeDownloadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private MarkMessageAsDownloadedOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDeliveryInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetSignedDeliveryInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListOfSentMessagesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetListOfReceivedMessagesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ConfirmDeliveryOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMessageStateChangesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetMessageAuthorOperationCompleted As System.Threading.SendOrPostCallback
        
        Private EraseMessageOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials counts as a caller's choice. While it is False,
        ''' the Url setter may turn default credentials off again when the endpoint leaves
        ''' localhost.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The order here matters. Url is assigned through the shadowed setter first. At that point
        ''' MyBase.Url is still empty, so IsLocalFileSystemWebService returns False and the setter
        ''' only stores the value. Credentials are then decided from the new endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' A missing or malformed setting reaches System.Uri in IsLocalFileSystemWebService,
            ' and an unparsable string makes construction throw there.
            Me.Url = My.MySettings.Default.ISDS_ISDS_Info_dmInfoWebService
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This goes through the shadowed property, which also sets
                ' useDefaultCredentialsSetExplicitly to True. The next line must therefore run
                ' after it to mark the choice as automatic.
                Me.UseDefaultCredentials = true
                ' Marks the credential choice as automatic, so a later switch to a non-local Url
                ' can undo it.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any other endpoint, the credential setting is treated as fixed from the
                ' start, so later Url changes never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the endpoint can undo automatic credentials.
        ''' Default credentials are cleared only when all three hold: the old URL is localhost on a
        ''' port of 1024 or more, the caller never set UseDefaultCredentials, and the new URL is not
        ''' such a localhost URL. For example, going from localhost port 8080 to a remote host on
        ''' the default port 80 clears them. Going from localhost 8080 to localhost 9090 leaves them
        ''' on.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' MyBase.Url is read before it is overwritten on the last line of the setter, so
                ' the check sees the old endpoint.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' MyBase is used so the flag stays False. Assigning through Me would mark the
                    ' choice as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment, even of the current value, marks the credential choice as explicit, and
        ''' from then on the Url setter leaves it alone.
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
        ''' Each Completed event is raised from its private On...OperationCompleted handler, which
        ''' InvokeAsync calls through the SendOrPostCallback once the call finishes, fails or is
        ''' cancelled. Handlers should check Error and Cancelled on the event arguments before
        ''' reading the result.
        ''' </summary>
        Public Event VerifyMessageCompleted As VerifyMessageCompletedEventHandler
        
        Public Event MessageEnvelopeDownloadCompleted As MessageEnvelopeDownloadCompletedEventHandler
        
        Public Event MarkMessageAsDownloadedCompleted As MarkMessageAsDownloadedCompletedEventHandler
        
        Public Event GetDeliveryInfoCompleted As GetDeliveryInfoCompletedEventHandler
        
        Public Event GetSignedDeliveryInfoCompleted As GetSignedDeliveryInfoCompletedEventHandler
        
        Public Event GetListOfSentMessagesCompleted As GetListOfSentMessagesCompletedEventHandler
        
        Public Event GetListOfReceivedMessagesCompleted As GetListOfReceivedMessagesCompletedEventHandler
        
        Public Event ConfirmDeliveryCompleted As ConfirmDeliveryCompletedEventHandler
        
        Public Event GetMessageStateChangesCompleted As GetMessageStateChangesCompletedEventHandler
        
        Public Event GetMessageAuthorCompleted As GetMessageAuthorCompletedEventHandler
        
        Public Event EraseMessageCompleted As EraseMessageCompletedEventHandler
        
        ''' <summary>
        ''' Sends a tIDMessInput as the bare VerifyMessage element with an empty SOAP action, and
        ''' blocks until the VerifyMessageResponse element comes back deserialized. A SOAP fault or
        ''' transport failure is thrown from Invoke instead of being returned.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function VerifyMessage(<System.Xml.Serialization.XmlElementAttribute("VerifyMessage", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal VerifyMessage1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("VerifyMessageResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tMessageVerifyOutput
            ' Invoke returns the deserialized response parts. With a bare single return value, the
            ' response is element zero.
            Dim results() As Object = Me.Invoke("VerifyMessage", New Object() {VerifyMessage1})
            Return CType(results(0),tMessageVerifyOutput)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState. A call started this way cannot be told apart from others in
        ''' the completion event or singled out by CancelAsync.
        ''' </summary>
        Public Overloads Sub VerifyMessageAsync(ByVal VerifyMessage1 As tIDMessInput)
            Me.VerifyMessageAsync(VerifyMessage1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns as soon as the request is queued, and the result arrives through
        ''' VerifyMessageCompleted. userState is handed back in the event arguments and is the key
        ''' CancelAsync uses, so concurrent calls that need to be told apart or cancelled each need
        ''' their own object.
        ''' </summary>
        Public Overloads Sub VerifyMessageAsync(ByVal VerifyMessage1 As tIDMessInput, ByVal userState As Object)
            ' Creates the callback once per client instance and reuses it for later calls,
            ' avoiding a new delegate each time.
            If (Me.VerifyMessageOperationCompleted Is Nothing) Then
                Me.VerifyMessageOperationCompleted = AddressOf Me.OnVerifyMessageOperationCompleted
            End If
            Me.InvokeAsync("VerifyMessage", New Object() {VerifyMessage1}, Me.VerifyMessageOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when InvokeAsync finishes. VerifyMessageCompletedEvent is the event's backing
        ''' field, so when nothing is subscribed no event arguments are built and the outcome is
        ''' dropped. Otherwise the library's InvokeCompletedEventArgs is rewrapped so that
        ''' subscribers get a typed result along with Error, Cancelled and the original userState.
        ''' </summary>
        Private Sub OnVerifyMessageOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerifyMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VerifyMessageCompleted(Me, New VerifyMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as VerifyMessage, but with its own element names, returning the envelope
        ''' download as tMessEnvelDownOutput for the given tIDMessInput.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function MessageEnvelopeDownload(<System.Xml.Serialization.XmlElementAttribute("MessageEnvelopeDownload", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal MessageEnvelopeDownload1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("MessageEnvelopeDownloadResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tMessEnvelDownOutput
            Dim results() As Object = Me.Invoke("MessageEnvelopeDownload", New Object() {MessageEnvelopeDownload1})
            Return CType(results(0),tMessEnvelDownOutput)
        End Function
        
        Public Overloads Sub MessageEnvelopeDownloadAsync(ByVal MessageEnvelopeDownload1 As tIDMessInput)
            Me.MessageEnvelopeDownloadAsync(MessageEnvelopeDownload1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts MessageEnvelopeDownload without blocking. The result is delivered by
        ''' MessageEnvelopeDownloadCompleted with the userState given here.
        ''' </summary>
        Public Overloads Sub MessageEnvelopeDownloadAsync(ByVal MessageEnvelopeDownload1 As tIDMessInput, ByVal userState As Object)
            If (Me.MessageEnvelopeDownloadOperationCompleted Is Nothing) Then
                Me.MessageEnvelopeDownloadOperationCompleted = AddressOf Me.OnMessageEnvelopeDownloadOperationCompleted
            End If
            Me.InvokeAsync("MessageEnvelopeDownload", New Object() {MessageEnvelopeDownload1}, Me.MessageEnvelopeDownloadOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises MessageEnvelopeDownloadCompleted only when a handler is attached; the Results
        ''' array from InvokeCompletedEventArgs is passed on to the typed arguments.
        ''' </summary>
        Private Sub OnMessageEnvelopeDownloadOperationCompleted(ByVal arg As Object)
            If (Not (Me.MessageEnvelopeDownloadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MessageEnvelopeDownloadCompleted(Me, New MessageEnvelopeDownloadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends MarkMessageAsDownloaded with a tIDMessInput and returns a tMarkMessOutput. Like
        ''' the other blocking calls, it throws on faults rather than returning Nothing.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function MarkMessageAsDownloaded(<System.Xml.Serialization.XmlElementAttribute("MarkMessageAsDownloaded", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal MarkMessageAsDownloaded1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("MarkMessageAsDownloadedResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tMarkMessOutput
            Dim results() As Object = Me.Invoke("MarkMessageAsDownloaded", New Object() {MarkMessageAsDownloaded1})
            Return CType(results(0),tMarkMessOutput)
        End Function
        
        Public Overloads Sub MarkMessageAsDownloadedAsync(ByVal MarkMessageAsDownloaded1 As tIDMessInput)
            Me.MarkMessageAsDownloadedAsync(MarkMessageAsDownloaded1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Async form of MarkMessageAsDownloaded. It uses its own callback field, so its
        ''' completions never reach another operation's event.
        ''' </summary>
        Public Overloads Sub MarkMessageAsDownloadedAsync(ByVal MarkMessageAsDownloaded1 As tIDMessInput, ByVal userState As Object)
            If (Me.MarkMessageAsDownloadedOperationCompleted Is Nothing) Then
                Me.MarkMessageAsDownloadedOperationCompleted = AddressOf Me.OnMarkMessageAsDownloadedOperationCompleted
            End If
            Me.InvokeAsync("MarkMessageAsDownloaded", New Object() {MarkMessageAsDownloaded1}, Me.MarkMessageAsDownloadedOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the finished MarkMessageAsDownloaded call into MarkMessageAsDownloadedCompleted
        ''' when someone listens.
        ''' </summary>
        Private Sub OnMarkMessageAsDownloadedOperationCompleted(ByVal arg As Object)
            If (Not (Me.MarkMessageAsDownloadedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent MarkMessageAsDownloadedCompleted(Me, New MarkMessageAsDownloadedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Requests delivery information for the message named in the tIDMessInput and returns it
        ''' as tDeliveryMessageOutput.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetDeliveryInfo(<System.Xml.Serialization.XmlElementAttribute("GetDeliveryInfo", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetDeliveryInfo1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("GetDeliveryInfoResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tDeliveryMessageOutput
            Dim results() As Object = Me.Invoke("GetDeliveryInfo", New Object() {GetDeliveryInfo1})
            Return CType(results(0),tDeliveryMessageOutput)
        End Function
        
        Public Overloads Sub GetDeliveryInfoAsync(ByVal GetDeliveryInfo1 As tIDMessInput)
            Me.GetDeliveryInfoAsync(GetDeliveryInfo1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking GetDeliveryInfo. The result arrives through GetDeliveryInfoCompleted.
        ''' </summary>
        Public Overloads Sub GetDeliveryInfoAsync(ByVal GetDeliveryInfo1 As tIDMessInput, ByVal userState As Object)
            If (Me.GetDeliveryInfoOperationCompleted Is Nothing) Then
                Me.GetDeliveryInfoOperationCompleted = AddressOf Me.OnGetDeliveryInfoOperationCompleted
            End If
            Me.InvokeAsync("GetDeliveryInfo", New Object() {GetDeliveryInfo1}, Me.GetDeliveryInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the GetDeliveryInfo outcome, including a failure in Error, to
        ''' GetDeliveryInfoCompleted subscribers.
        ''' </summary>
        Private Sub OnGetDeliveryInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDeliveryInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDeliveryInfoCompleted(Me, New GetDeliveryInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same request type as GetDeliveryInfo, but calls GetSignedDeliveryInfo and returns
        ''' tSignDelivMessOutput.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetSignedDeliveryInfo(<System.Xml.Serialization.XmlElementAttribute("GetSignedDeliveryInfo", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetSignedDeliveryInfo1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("GetSignedDeliveryInfoResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tSignDelivMessOutput
            Dim results() As Object = Me.Invoke("GetSignedDeliveryInfo", New Object() {GetSignedDeliveryInfo1})
            Return CType(results(0),tSignDelivMessOutput)
        End Function
        
        Public Overloads Sub GetSignedDeliveryInfoAsync(ByVal GetSignedDeliveryInfo1 As tIDMessInput)
            Me.GetSignedDeliveryInfoAsync(GetSignedDeliveryInfo1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking GetSignedDeliveryInfo. It reports through GetSignedDeliveryInfoCompleted.
        ''' </summary>
        Public Overloads Sub GetSignedDeliveryInfoAsync(ByVal GetSignedDeliveryInfo1 As tIDMessInput, ByVal userState As Object)
            If (Me.GetSignedDeliveryInfoOperationCompleted Is Nothing) Then
                Me.GetSignedDeliveryInfoOperationCompleted = AddressOf Me.OnGetSignedDeliveryInfoOperationCompleted
            End If
            Me.InvokeAsync("GetSignedDeliveryInfo", New Object() {GetSignedDeliveryInfo1}, Me.GetSignedDeliveryInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetSignedDeliveryInfoCompleted with the wrapped results when a handler exists.
        ''' </summary>
        Private Sub OnGetSignedDeliveryInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSignedDeliveryInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetSignedDeliveryInfoCompleted(Me, New GetSignedDeliveryInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a tListOfSentInput and returns tListOfMessOutput. The received-messages call below
        ''' returns that same output type from a different input type.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetListOfSentMessages(<System.Xml.Serialization.XmlElementAttribute("GetListOfSentMessages", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetListOfSentMessages1 As tListOfSentInput) As <System.Xml.Serialization.XmlElementAttribute("GetListOfSentMessagesResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tListOfMessOutput
            Dim results() As Object = Me.Invoke("GetListOfSentMessages", New Object() {GetListOfSentMessages1})
            Return CType(results(0),tListOfMessOutput)
        End Function
        
        Public Overloads Sub GetListOfSentMessagesAsync(ByVal GetListOfSentMessages1 As tListOfSentInput)
            Me.GetListOfSentMessagesAsync(GetListOfSentMessages1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking GetListOfSentMessages. Reusing one userState for two pending calls makes
        ''' InvokeAsync reject the second.
        ''' </summary>
        Public Overloads Sub GetListOfSentMessagesAsync(ByVal GetListOfSentMessages1 As tListOfSentInput, ByVal userState As Object)
            If (Me.GetListOfSentMessagesOperationCompleted Is Nothing) Then
                Me.GetListOfSentMessagesOperationCompleted = AddressOf Me.OnGetListOfSentMessagesOperationCompleted
            End If
            Me.InvokeAsync("GetListOfSentMessages", New Object() {GetListOfSentMessages1}, Me.GetListOfSentMessagesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Passes the sent-list outcome to GetListOfSentMessagesCompleted subscribers.
        ''' </summary>
        Private Sub OnGetListOfSentMessagesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListOfSentMessagesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListOfSentMessagesCompleted(Me, New GetListOfSentMessagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a tListOfFReceivedInput and returns the received list in the same
        ''' tListOfMessOutput shape as the sent list.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetListOfReceivedMessages(<System.Xml.Serialization.XmlElementAttribute("GetListOfReceivedMessages", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetListOfReceivedMessages1 As tListOfFReceivedInput) As <System.Xml.Serialization.XmlElementAttribute("GetListOfReceivedMessagesResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tListOfMessOutput
            Dim results() As Object = Me.Invoke("GetListOfReceivedMessages", New Object() {GetListOfReceivedMessages1})
            Return CType(results(0),tListOfMessOutput)
        End Function
        
        Public Overloads Sub GetListOfReceivedMessagesAsync(ByVal GetListOfReceivedMessages1 As tListOfFReceivedInput)
            Me.GetListOfReceivedMessagesAsync(GetListOfReceivedMessages1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking GetListOfReceivedMessages. It completes through
        ''' GetListOfReceivedMessagesCompleted.
        ''' </summary>
        Public Overloads Sub GetListOfReceivedMessagesAsync(ByVal GetListOfReceivedMessages1 As tListOfFReceivedInput, ByVal userState As Object)
            If (Me.GetListOfReceivedMessagesOperationCompleted Is Nothing) Then
                Me.GetListOfReceivedMessagesOperationCompleted = AddressOf Me.OnGetListOfReceivedMessagesOperationCompleted
            End If
            Me.InvokeAsync("GetListOfReceivedMessages", New Object() {GetListOfReceivedMessages1}, Me.GetListOfReceivedMessagesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Rewraps the received-list outcome for GetListOfReceivedMessagesCompleted.
        ''' </summary>
        Private Sub OnGetListOfReceivedMessagesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetListOfReceivedMessagesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetListOfReceivedMessagesCompleted(Me, New GetListOfReceivedMessagesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends ConfirmDelivery for the message in the tIDMessInput and returns a
        ''' tConfirmDeliveryOutput.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function ConfirmDelivery(<System.Xml.Serialization.XmlElementAttribute("ConfirmDelivery", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal ConfirmDelivery1 As tIDMessInput) As <System.Xml.Serialization.XmlElementAttribute("ConfirmDeliveryResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tConfirmDeliveryOutput
            Dim results() As Object = Me.Invoke("ConfirmDelivery", New Object() {ConfirmDelivery1})
            Return CType(results(0),tConfirmDeliveryOutput)
        End Function
        
        Public Overloads Sub ConfirmDeliveryAsync(ByVal ConfirmDelivery1 As tIDMessInput)
            Me.ConfirmDeliveryAsync(ConfirmDelivery1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking ConfirmDelivery. It reports through ConfirmDeliveryCompleted.
        ''' </summary>
        Public Overloads Sub ConfirmDeliveryAsync(ByVal ConfirmDelivery1 As tIDMessInput, ByVal userState As Object)
            If (Me.ConfirmDeliveryOperationCompleted Is Nothing) Then
                Me.ConfirmDeliveryOperationCompleted = AddressOf Me.OnConfirmDeliveryOperationCompleted
            End If
            Me.InvokeAsync("ConfirmDelivery", New Object() {ConfirmDelivery1}, Me.ConfirmDeliveryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ConfirmDeliveryCompleted only when subscribed.
        ''' </summary>
        Private Sub OnConfirmDeliveryOperationCompleted(ByVal arg As Object)
            If (Not (Me.ConfirmDeliveryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ConfirmDeliveryCompleted(Me, New ConfirmDeliveryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a tGetStateChangesInput and returns the reported changes as
        ''' tGetStateChangesOutput.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetMessageStateChanges(<System.Xml.Serialization.XmlElementAttribute("GetMessageStateChanges", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetMessageStateChanges1 As tGetStateChangesInput) As <System.Xml.Serialization.XmlElementAttribute("GetMessageStateChangesResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tGetStateChangesOutput
            Dim results() As Object = Me.Invoke("GetMessageStateChanges", New Object() {GetMessageStateChanges1})
            Return CType(results(0),tGetStateChangesOutput)
        End Function
        
        Public Overloads Sub GetMessageStateChangesAsync(ByVal GetMessageStateChanges1 As tGetStateChangesInput)
            Me.GetMessageStateChangesAsync(GetMessageStateChanges1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking GetMessageStateChanges. It completes through
        ''' GetMessageStateChangesCompleted.
        ''' </summary>
        Public Overloads Sub GetMessageStateChangesAsync(ByVal GetMessageStateChanges1 As tGetStateChangesInput, ByVal userState As Object)
            If (Me.GetMessageStateChangesOperationCompleted Is Nothing) Then
                Me.GetMessageStateChangesOperationCompleted = AddressOf Me.OnGetMessageStateChangesOperationCompleted
            End If
            Me.InvokeAsync("GetMessageStateChanges", New Object() {GetMessageStateChanges1}, Me.GetMessageStateChangesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Forwards the GetMessageStateChanges outcome, with Error and Cancelled, to subscribers.
        ''' </summary>
        Private Sub OnGetMessageStateChangesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMessageStateChangesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMessageStateChangesCompleted(Me, New GetMessageStateChangesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a tGetAuthorInput and returns the author data as tGetAuthorOutput.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function GetMessageAuthor(<System.Xml.Serialization.XmlElementAttribute("GetMessageAuthor", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal GetMessageAuthor1 As tGetAuthorInput) As <System.Xml.Serialization.XmlElementAttribute("GetMessageAuthorResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tGetAuthorOutput
            Dim results() As Object = Me.Invoke("GetMessageAuthor", New Object() {GetMessageAuthor1})
            Return CType(results(0),tGetAuthorOutput)
        End Function
        
        Public Overloads Sub GetMessageAuthorAsync(ByVal GetMessageAuthor1 As tGetAuthorInput)
            Me.GetMessageAuthorAsync(GetMessageAuthor1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking GetMessageAuthor. It reports through GetMessageAuthorCompleted.
        ''' </summary>
        Public Overloads Sub GetMessageAuthorAsync(ByVal GetMessageAuthor1 As tGetAuthorInput, ByVal userState As Object)
            If (Me.GetMessageAuthorOperationCompleted Is Nothing) Then
                Me.GetMessageAuthorOperationCompleted = AddressOf Me.OnGetMessageAuthorOperationCompleted
            End If
            Me.InvokeAsync("GetMessageAuthor", New Object() {GetMessageAuthor1}, Me.GetMessageAuthorOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetMessageAuthorCompleted with the wrapped outcome when a handler is attached.
        ''' </summary>
        Private Sub OnGetMessageAuthorOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetMessageAuthorCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetMessageAuthorCompleted(Me, New GetMessageAuthorCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a tEraseMessageIntput as the EraseMessage element and returns tEraseMessageOutput.
        ''' The type name is used as declared.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Bare)>  _
        Public Function EraseMessage(<System.Xml.Serialization.XmlElementAttribute("EraseMessage", [Namespace]:="http://isds.czechpoint.cz/v20")> ByVal EraseMessage1 As tEraseMessageIntput) As <System.Xml.Serialization.XmlElementAttribute("EraseMessageResponse", [Namespace]:="http://isds.czechpoint.cz/v20")> tEraseMessageOutput
            Dim results() As Object = Me.Invoke("EraseMessage", New Object() {EraseMessage1})
            Return CType(results(0),tEraseMessageOutput)
        End Function
        
        Public Overloads Sub EraseMessageAsync(ByVal EraseMessage1 As tEraseMessageIntput)
            Me.EraseMessageAsync(EraseMessage1, Nothing)
        End Sub
        
        ''' <summary>
        ''' Non-blocking EraseMessage. It completes through EraseMessageCompleted.
        ''' </summary>
        Public Overloads Sub EraseMessageAsync(ByVal EraseMessage1 As tEraseMessageIntput, ByVal userState As Object)
            If (Me.EraseMessageOperationCompleted Is Nothing) Then
                Me.EraseMessageOperationCompleted = AddressOf Me.OnEraseMessageOperationCompleted
            End If
            Me.InvokeAsync("EraseMessage", New Object() {EraseMessage1}, Me.EraseMessageOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Last of the completion handlers. It follows the same subscriber check and rewrapping as
        ''' the others.
        ''' </summary>
        Private Sub OnEraseMessageOperationCompleted(ByVal arg As Object)
            If (Not (Me.EraseMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EraseMessageCompleted(Me, New EraseMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Exposes the base cancellation. It cancels the pending asynchronous call started with
        ''' this userState, and that call's Completed event then reports Cancelled as True. Calls
        ''' started with a Nothing userState cannot be picked out here.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only for an absolute URI whose host equals localhost, ignoring case, on a
        ''' port of 1024 or higher. Nothing, or an empty string caught by the first check, returns
        ''' False before any parsing.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed string makes the System.Uri constructor throw, and the
            ' exception passes out through the Url setter or the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A URI with no explicit port takes its scheme's default, so localhost over plain http
            ' gets port 80 and yields False. Localhost on port 8080 yields True. A loopback IP
            ' address does not match the host comparison.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

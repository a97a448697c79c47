
''' <summary>
''' This is a SOAP 1.1 client for the binding Service1Soap. Each operation has a blocking method
''' and an event-based Async pair. The SoapAction and namespace in the attributes must match the
''' service exactly, or the server rejects the call.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3190.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="https://www.launcher-service.example/")>  _
Public Class Service1
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Each operation has a callback field like this one, created on the first Async call and
    ''' reused afterwards. It stays Nothing until that operation is first started
    ''' asynchronously.
    ''' </summary>
    Private getRaldadorMessageOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' queryEmail is declared as a Sub, so the callback held here raises its event with plain
    ''' AsyncCompletedEventArgs. No results-carrying args type is built for it.
    ''' </summary>
    Private queryEmailOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' getSilks is the only operation here that takes a Date argument. The callback cached in this
    ''' field therefore completes a request whose body held an xs:dateTime value.
    ''' </summary>
    Private getSilksOperationCompleted As System.Threading.SendOrPostCallback
    
    Private checkRegistrationOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' This field and queryEmailOperationCompleted are the only two whose callbacks raise
    ''' AsyncCompletedEventArgs, because sendUpdateEmail and queryEmail are the only operations
    ''' declared as Sub.
    ''' </summary>
    Private sendUpdateEmailOperationCompleted As System.Threading.SendOrPostCallback
    
    Private BA_Betdaq_checkRegistrationOperationCompleted As System.Threading.SendOrPostCallback
    
    Private BA_Betdaq_checkStreamingOperationCompleted As System.Threading.SendOrPostCallback
    
    Private register_BA_Betdaq_UserOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' The callback stored here completes one of the two operations that return Boolean; the other
    ''' is usePromoCode. In the async path the Boolean stays boxed inside Results and is never cast.
    ''' </summary>
    Private checkBetfairRegistrationOperationCompleted As System.Threading.SendOrPostCallback
    
    Private checkBetfairRegistration2OperationCompleted As System.Threading.SendOrPostCallback
    
    Private getVersionOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getVersionTestOperationCompleted As System.Threading.SendOrPostCallback
    
    Private isExpiredOperationCompleted As System.Threading.SendOrPostCallback
    
    Private setBetfairExpiryOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' This field is kept apart from setBetfairExpiryOperationCompleted even though both operations
    ''' take the same three strings. Each completion therefore raises only its own event.
    ''' </summary>
    Private setBetfairExpiriesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getBetfairExpiryOperationCompleted As System.Threading.SendOrPostCallback
    
    Private usePromoCodeOperationCompleted As System.Threading.SendOrPostCallback
    
    Private registerBetfairUserOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getSubTokenOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getCountriesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getBetdaqMetaDataOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getRaceTimesOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' This field, the three after it and getHistoricalFileOperationCompleted serve the operations
    ''' whose results are byte arrays decoded from base64. Their completions carry whole files in
    ''' memory.
    ''' </summary>
    Private getFileOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetFileOfficialBAOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetFile_BA_Betdaq_BetaOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetFile_BA_BetdaqOperationCompleted As System.Threading.SendOrPostCallback
    
    Private getLatestSoccerScoresOperationCompleted As System.Threading.SendOrPostCallback
    
    Private listHistoricalFilesOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' getHistoricalFile is the only byte-returning operation with more than one argument. Its
    ''' callback is created the same lazy way as all the others.
    ''' </summary>
    Private getHistoricalFileOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' This is False while default credentials are on only because the URL was local. It is
    ''' True once a caller sets UseDefaultCredentials, or when the constructor found a non-local
    ''' URL.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    ''' <summary>
    ''' The endpoint comes from the application settings entry BA_Launcher_raldador_Service1.
    ''' Default credentials are turned on only when that URL is a localhost address on port 1024
    ''' or higher.
    ''' </summary>
    Public Sub New()
        ' The base constructor runs before anything else. Url and the credential flag are first
        ' touched only after it has returned, so the shadowed setters below act on a fully built
        ' base object.
        MyBase.New
        ' This goes through the shadowed Url setter, not the base property. The flag is still
        ' False at this point, but the base Url is not yet a local address, so the setter
        ' leaves the credentials alone.
        Me.Url = My.MySettings.Default.BA_Launcher_raldador_Service1
        ' Me.Url reads back the value that was just assigned, through the shadowed getter. For
        ' example, an http URL on host localhost with port 8080 gives True here. The same URL with
        ' no port gives False, because the implied port is 80.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            ' With default credentials on, the request carries the credentials of the account the
            ' process runs under whenever the server asks for authentication. With them off, no
            ' such credentials are offered.
            Me.UseDefaultCredentials = true
            ' This must come after the assignment above. The shadowed UseDefaultCredentials
            ' setter marks the value as explicit, and this line undoes that. The flag then
            ' records that the credentials were chosen only because the URL is local, so a
            ' later move to a remote URL can clear them.
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' A non-local URL means default credentials were never turned on for locality.
            ' Marking the value explicit here stops any later Url change from touching it.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' This is declared Shadows, not Overrides. The credential logic runs only when the object
    ''' is used through a Service1 reference. Code that holds it as SoapHttpClientProtocol sets
    ''' the base Url directly and skips the logic.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            ' The getter keeps no value of its own. The base property is the only storage, so
            ' reading Url through a Service1 reference or a base reference always gives the same
            ' text.
            Return MyBase.Url
        End Get
        Set
            ' Worked case: the constructor loaded a localhost URL on port 8080, so credentials are
            ' on and the flag is False. Assigning a remote URL makes all three tests true, and
            ' credentials go off. Assigning a localhost URL after that fails the first test,
            ' because the old URL is no longer local, so credentials are not turned back on. A
            ' caller who set UseDefaultCredentials themselves fails the second test and keeps that
            ' choice whatever Url becomes.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' This writes the base property directly so that the explicit flag stays
                ' False. Going through the shadowed setter here would lock the value in.
                MyBase.UseDefaultCredentials = false
            End If
            ' The check above reads the old URL, so the base Url is replaced only after it.
            MyBase.Url = value
        End Set
    End Property
    
    ''' <summary>
    ''' This is declared Shadows for the same reason as Url. Setting it through a base-class
    ''' reference does not mark the value as explicit.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            ' As with Url, no copy is kept in this class. The base property holds the value, so
            ' both views of it agree.
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            ' Only this setter sets the flag to True, and the constructor is the only place that
            ' sets it back to False. Reading the property never changes the flag.
            MyBase.UseDefaultCredentials = value
            ' Any assignment by a caller, even False, counts as explicit. After that, Url
            ' changes never alter the credentials.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    ''' <summary>
    ''' Each operation raises its Completed event from the base class's async machinery. When
    ''' the call was started on the Windows Forms UI thread, the handler runs on that thread
    ''' through the captured SynchronizationContext.
    ''' </summary>
    Public Event getRaldadorMessageCompleted As getRaldadorMessageCompletedEventHandler
    
    ''' <summary>
    ''' queryEmailCompleted and sendUpdateEmailCompleted are the two events that carry no result.
    ''' They match the two operations declared as Sub.
    ''' </summary>
    Public Event queryEmailCompleted As queryEmailCompletedEventHandler
    
    ''' <summary>
    ''' getSilksCompleted fires once per getSilksAsync call, whether that call succeeded, failed or
    ''' was cancelled. A handler tells these apart through the args, not through separate events.
    ''' </summary>
    Public Event getSilksCompleted As getSilksCompletedEventHandler
    
    Public Event checkRegistrationCompleted As checkRegistrationCompletedEventHandler
    
    Public Event sendUpdateEmailCompleted As sendUpdateEmailCompletedEventHandler
    
    Public Event BA_Betdaq_checkRegistrationCompleted As BA_Betdaq_checkRegistrationCompletedEventHandler
    
    Public Event BA_Betdaq_checkStreamingCompleted As BA_Betdaq_checkStreamingCompletedEventHandler
    
    Public Event register_BA_Betdaq_UserCompleted As register_BA_Betdaq_UserCompletedEventHandler
    
    ''' <summary>
    ''' The handler for this event receives a Results array whose single entry is the boxed Boolean
    ''' from the response. The cast to Boolean that the blocking method performs is not applied on
    ''' this path.
    ''' </summary>
    Public Event checkBetfairRegistrationCompleted As checkBetfairRegistrationCompletedEventHandler
    
    Public Event checkBetfairRegistration2Completed As checkBetfairRegistration2CompletedEventHandler
    
    Public Event getVersionCompleted As getVersionCompletedEventHandler
    
    Public Event getVersionTestCompleted As getVersionTestCompletedEventHandler
    
    Public Event isExpiredCompleted As isExpiredCompletedEventHandler
    
    Public Event setBetfairExpiryCompleted As setBetfairExpiryCompletedEventHandler
    
    Public Event setBetfairExpiriesCompleted As setBetfairExpiriesCompletedEventHandler
    
    Public Event getBetfairExpiryCompleted As getBetfairExpiryCompletedEventHandler
    
    Public Event usePromoCodeCompleted As usePromoCodeCompletedEventHandler
    
    Public Event registerBetfairUserCompleted As registerBetfairUserCompletedEventHandler
    
    Public Event getSubTokenCompleted As getSubTokenCompletedEventHandler
    
    Public Event getCountriesCompleted As getCountriesCompletedEventHandler
    
    Public Event getBetdaqMetaDataCompleted As getBetdaqMetaDataCompletedEventHandler
    
    Public Event getRaceTimesCompleted As getRaceTimesCompletedEventHandler
    
    ''' <summary>
    ''' getFileCompleted, the three GetFile events after it and getHistoricalFileCompleted deliver
    ''' byte data. A handler receives the whole decoded file at once rather than in pieces.
    ''' </summary>
    Public Event getFileCompleted As getFileCompletedEventHandler
    
    Public Event GetFileOfficialBACompleted As GetFileOfficialBACompletedEventHandler
    
    Public Event GetFile_BA_Betdaq_BetaCompleted As GetFile_BA_Betdaq_BetaCompletedEventHandler
    
    Public Event GetFile_BA_BetdaqCompleted As GetFile_BA_BetdaqCompletedEventHandler
    
    Public Event getLatestSoccerScoresCompleted As getLatestSoccerScoresCompletedEventHandler
    
    Public Event listHistoricalFilesCompleted As listHistoricalFilesCompletedEventHandler
    
    ''' <summary>
    ''' This is the last per-operation event. Every operation in this class has exactly one
    ''' Completed event, one callback field and one private completion method.
    ''' </summary>
    Public Event getHistoricalFileCompleted As getHistoricalFileCompletedEventHandler
    
    ''' <summary>
    ''' The first argument becomes the SOAPAction HTTP header. With Wrapped style the body holds one
    ''' element named after the operation, in the request namespace. Literal use means the XML
    ''' follows the schema directly, without SOAP encoding type attributes. Here the wrapper element
    ''' is empty, because the operation takes no arguments.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getRaldadorMessage", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getRaldadorMessage() As String()
        ' Invoke finds the operation's metadata by this name among the methods of this class.
        ' The string must stay equal to the method's own name. Invoke throws SoapException for
        ' a server fault and WebException for a transport failure; neither is caught here.
        Dim results() As Object = Me.Invoke("getRaldadorMessage", New Object(-1) {})
        ' results(0) is the single wrapped return value. An empty or absent string array comes
        ' back as Nothing, not as a zero-length array.
        Return CType(results(0),String())
    End Function
    
    ''' <summary>
    ''' This overload exists for callers that never need to cancel or tell calls apart. It adds no
    ''' behaviour of its own.
    ''' </summary>
    Public Overloads Sub getRaldadorMessageAsync()
        Me.getRaldadorMessageAsync(Nothing)
    End Sub
    
    ''' <summary>
    ''' userState is the key CancelAsync uses to find this pending call. Give each concurrent
    ''' call its own object so it can be cancelled on its own; the overload without it passes
    ''' Nothing.
    ''' </summary>
    Public Overloads Sub getRaldadorMessageAsync(ByVal userState As Object)
        If (Me.getRaldadorMessageOperationCompleted Is Nothing) Then
            ' AddressOf binds the private handler to this instance. The base class later calls it
            ' with the completion data, so events are raised on the same Service1 object that
            ' started the call.
            Me.getRaldadorMessageOperationCompleted = AddressOf Me.OngetRaldadorMessageOperationCompleted
        End If
        ' InvokeAsync returns at once. Serialization, the HTTP exchange and deserialization happen
        ' afterwards, and their outcome, including any fault, reaches the cached callback instead
        ' of being thrown here.
        Me.InvokeAsync("getRaldadorMessage", New Object(-1) {}, Me.getRaldadorMessageOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' If no handler is attached when the call finishes, the result and any error are dropped
    ''' without notice. Attach the handler before starting the call.
    ''' </summary>
    Private Sub OngetRaldadorMessageOperationCompleted(ByVal arg As Object)
        ' The event's backing field is checked rather than just raising the event, so the
        ' argument cast and the event-args allocation are skipped when nobody listens.
        If (Not (Me.getRaldadorMessageCompletedEvent) Is Nothing) Then
            ' The base class passes the completion data typed as Object, which is why the
            ' parameter is Object and this cast is needed before Results and Error can be read.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are copied across in that order. When Error
            ' is set or Cancelled is True, the Results array should not be relied on.
            RaiseEvent getRaldadorMessageCompleted(Me, New getRaldadorMessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Seven strings become seven child elements of the queryEmail wrapper, each named after its VB
    ''' parameter. Renaming a parameter here changes the XML the server receives, even though all
    ''' callers still compile.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/queryEmail", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub queryEmail(ByVal userName As String, ByVal userActualName As String, ByVal emailAddr As String, ByVal topic As String, ByVal product As String, ByVal os As String, ByVal msg As String)
        ' This operation returns nothing, so the results array is ignored. Only an exception
        ' shows that the call failed.
        Me.Invoke("queryEmail", New Object() {userName, userActualName, emailAddr, topic, product, os, msg})
    End Sub
    
    ''' <summary>
    ''' All seven values are forwarded unchanged, and the call is keyed by Nothing.
    ''' </summary>
    Public Overloads Sub queryEmailAsync(ByVal userName As String, ByVal userActualName As String, ByVal emailAddr As String, ByVal topic As String, ByVal product As String, ByVal os As String, ByVal msg As String)
        Me.queryEmailAsync(userName, userActualName, emailAddr, topic, product, os, msg, Nothing)
    End Sub
    
    ''' <summary>
    ''' InvokeAsync looks up the metadata of the blocking queryEmail method by name. This array is
    ''' therefore bound to that method's parameter list by position, and any reordering must be made
    ''' in both places.
    ''' </summary>
    Public Overloads Sub queryEmailAsync(ByVal userName As String, ByVal userActualName As String, ByVal emailAddr As String, ByVal topic As String, ByVal product As String, ByVal os As String, ByVal msg As String, ByVal userState As Object)
        If (Me.queryEmailOperationCompleted Is Nothing) Then
            Me.queryEmailOperationCompleted = AddressOf Me.OnqueryEmailOperationCompleted
        End If
        Me.InvokeAsync("queryEmail", New Object() {userName, userActualName, emailAddr, topic, product, os, msg}, Me.queryEmailOperationCompleted, userState)
    End Sub
    
    Private Sub OnqueryEmailOperationCompleted(ByVal arg As Object)
        ' A void operation still reports failure here. A server fault or transport error arrives
        ' as invokeArgs.Error instead of being thrown, so a handler that ignores Error never
        ' learns that the message was not accepted.
        If (Not (Me.queryEmailCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' This is a void operation, so the plain AsyncCompletedEventArgs is used. Handlers
            ' can check only Error, Cancelled and UserState.
            RaiseEvent queryEmailCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Two child elements are sent, marketId then marketDate. The xs:dateTime form always includes
    ''' a time of day, so a Date with no time part goes out as midnight.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getSilks", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getSilks(ByVal marketId As String, ByVal marketDate As Date) As String
        ' The argument order in this array must match the parameter order of the method,
        ' because values are bound to the method's parameters by position. marketDate is sent
        ' as an XML dateTime.
        Dim results() As Object = Me.Invoke("getSilks", New Object() {marketId, marketDate})
        ' If the response has no return element, results(0) stays Nothing and the String cast
        ' passes Nothing straight through, with no exception.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getSilksAsync(ByVal marketId As String, ByVal marketDate As Date)
        Me.getSilksAsync(marketId, marketDate, Nothing)
    End Sub
    
    ''' <summary>
    ''' The Date is boxed into the Object array here. It is turned into XML only when the request is
    ''' written, after this method has returned.
    ''' </summary>
    Public Overloads Sub getSilksAsync(ByVal marketId As String, ByVal marketDate As Date, ByVal userState As Object)
        If (Me.getSilksOperationCompleted Is Nothing) Then
            Me.getSilksOperationCompleted = AddressOf Me.OngetSilksOperationCompleted
        End If
        Me.InvokeAsync("getSilks", New Object() {marketId, marketDate}, Me.getSilksOperationCompleted, userState)
    End Sub
    
    Private Sub OngetSilksOperationCompleted(ByVal arg As Object)
        If (Not (Me.getSilksCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The args type built here receives the boxed string result inside Results, exactly as
            ' the blocking getSilks would have received it before its cast.
            RaiseEvent getSilksCompleted(Me, New getSilksCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/checkRegistration", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function checkRegistration(ByVal userName As String) As String
        Dim results() As Object = Me.Invoke("checkRegistration", New Object() {userName})
        ' The string comes back exactly as the server wrote it. This client does no parsing,
        ' trimming or comparison of the registration answer.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub checkRegistrationAsync(ByVal userName As String)
        Me.checkRegistrationAsync(userName, Nothing)
    End Sub
    
    Public Overloads Sub checkRegistrationAsync(ByVal userName As String, ByVal userState As Object)
        If (Me.checkRegistrationOperationCompleted Is Nothing) Then
            Me.checkRegistrationOperationCompleted = AddressOf Me.OncheckRegistrationOperationCompleted
        End If
        ' The single userName is the whole request body under the checkRegistration wrapper. The
        ' same value sent through BA_Betdaq_checkStreamingAsync reaches a different operation only
        ' because the name and SOAPAction differ.
        Me.InvokeAsync("checkRegistration", New Object() {userName}, Me.checkRegistrationOperationCompleted, userState)
    End Sub
    
    Private Sub OncheckRegistrationOperationCompleted(ByVal arg As Object)
        If (Not (Me.checkRegistrationCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent checkRegistrationCompleted(Me, New checkRegistrationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/sendUpdateEmail", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub sendUpdateEmail(ByVal customerNumber As String, ByVal version As String)
        ' Two strings are sent, as customerNumber then version. Nothing is read from the response
        ' beyond checking that it is not a fault, so a successful return means only that the
        ' server accepted the message.
        Me.Invoke("sendUpdateEmail", New Object() {customerNumber, version})
    End Sub
    
    Public Overloads Sub sendUpdateEmailAsync(ByVal customerNumber As String, ByVal version As String)
        Me.sendUpdateEmailAsync(customerNumber, version, Nothing)
    End Sub
    
    ''' <summary>
    ''' The two strings are captured by value in the array at call time. Changing the caller's
    ''' variables afterwards does not change what is sent.
    ''' </summary>
    Public Overloads Sub sendUpdateEmailAsync(ByVal customerNumber As String, ByVal version As String, ByVal userState As Object)
        If (Me.sendUpdateEmailOperationCompleted Is Nothing) Then
            Me.sendUpdateEmailOperationCompleted = AddressOf Me.OnsendUpdateEmailOperationCompleted
        End If
        Me.InvokeAsync("sendUpdateEmail", New Object() {customerNumber, version}, Me.sendUpdateEmailOperationCompleted, userState)
    End Sub
    
    Private Sub OnsendUpdateEmailOperationCompleted(ByVal arg As Object)
        If (Not (Me.sendUpdateEmailCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' This mirrors OnqueryEmailOperationCompleted. Even if the server wrote content into
            ' the response, none of it reaches the handler.
            RaiseEvent sendUpdateEmailCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/BA_Betdaq_checkRegistration", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BA_Betdaq_checkRegistration(ByVal userName As String, ByVal versionNumber As String) As String
        ' versionNumber is a String and is sent exactly as passed. This client does no version
        ' parsing or comparison, so any format rule belongs to the caller and the server.
        Dim results() As Object = Me.Invoke("BA_Betdaq_checkRegistration", New Object() {userName, versionNumber})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub BA_Betdaq_checkRegistrationAsync(ByVal userName As String, ByVal versionNumber As String)
        Me.BA_Betdaq_checkRegistrationAsync(userName, versionNumber, Nothing)
    End Sub
    
    Public Overloads Sub BA_Betdaq_checkRegistrationAsync(ByVal userName As String, ByVal versionNumber As String, ByVal userState As Object)
        If (Me.BA_Betdaq_checkRegistrationOperationCompleted Is Nothing) Then
            Me.BA_Betdaq_checkRegistrationOperationCompleted = AddressOf Me.OnBA_Betdaq_checkRegistrationOperationCompleted
        End If
        ' This follows the same pattern as checkRegistrationAsync but adds versionNumber as a
        ' second element. The two operations must not be swapped when code is copied, because only
        ' the names separate them.
        Me.InvokeAsync("BA_Betdaq_checkRegistration", New Object() {userName, versionNumber}, Me.BA_Betdaq_checkRegistrationOperationCompleted, userState)
    End Sub
    
    Private Sub OnBA_Betdaq_checkRegistrationOperationCompleted(ByVal arg As Object)
        If (Not (Me.BA_Betdaq_checkRegistrationCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent BA_Betdaq_checkRegistrationCompleted(Me, New BA_Betdaq_checkRegistrationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/BA_Betdaq_checkStreaming", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BA_Betdaq_checkStreaming(ByVal userName As String) As String
        ' This has the same one-argument shape as checkRegistration and checkBetfairRegistration2.
        ' Only the operation name passed to Invoke, and the SOAPAction on the attribute, decide
        ' which server operation runs.
        Dim results() As Object = Me.Invoke("BA_Betdaq_checkStreaming", New Object() {userName})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub BA_Betdaq_checkStreamingAsync(ByVal userName As String)
        Me.BA_Betdaq_checkStreamingAsync(userName, Nothing)
    End Sub
    
    Public Overloads Sub BA_Betdaq_checkStreamingAsync(ByVal userName As String, ByVal userState As Object)
        If (Me.BA_Betdaq_checkStreamingOperationCompleted Is Nothing) Then
            Me.BA_Betdaq_checkStreamingOperationCompleted = AddressOf Me.OnBA_Betdaq_checkStreamingOperationCompleted
        End If
        Me.InvokeAsync("BA_Betdaq_checkStreaming", New Object() {userName}, Me.BA_Betdaq_checkStreamingOperationCompleted, userState)
    End Sub
    
    Private Sub OnBA_Betdaq_checkStreamingOperationCompleted(ByVal arg As Object)
        If (Not (Me.BA_Betdaq_checkStreamingCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent BA_Betdaq_checkStreamingCompleted(Me, New BA_Betdaq_checkStreamingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/register_BA_Betdaq_User", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function register_BA_Betdaq_User(ByVal firstName As String, ByVal lastName As String, ByVal emailAddr As String, ByVal userName As String, ByVal country As String) As String
        ' The reply is a single string. Whether registration succeeded is not signalled by the
        ' type, so callers must read the text itself, or catch the exception a fault raises.
        Dim results() As Object = Me.Invoke("register_BA_Betdaq_User", New Object() {firstName, lastName, emailAddr, userName, country})
        ' The five values are sent in this exact order. Swapping two string arguments still
        ' compiles and sends them under the wrong element names.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub register_BA_Betdaq_UserAsync(ByVal firstName As String, ByVal lastName As String, ByVal emailAddr As String, ByVal userName As String, ByVal country As String)
        Me.register_BA_Betdaq_UserAsync(firstName, lastName, emailAddr, userName, country, Nothing)
    End Sub
    
    Public Overloads Sub register_BA_Betdaq_UserAsync(ByVal firstName As String, ByVal lastName As String, ByVal emailAddr As String, ByVal userName As String, ByVal country As String, ByVal userState As Object)
        If (Me.register_BA_Betdaq_UserOperationCompleted Is Nothing) Then
            Me.register_BA_Betdaq_UserOperationCompleted = AddressOf Me.Onregister_BA_Betdaq_UserOperationCompleted
        End If
        ' The async array repeats the blocking method's order. Only the blocking signature defines
        ' the element names, so a change to one must be made to both.
        Me.InvokeAsync("register_BA_Betdaq_User", New Object() {firstName, lastName, emailAddr, userName, country}, Me.register_BA_Betdaq_UserOperationCompleted, userState)
    End Sub
    
    Private Sub Onregister_BA_Betdaq_UserOperationCompleted(ByVal arg As Object)
        If (Not (Me.register_BA_Betdaq_UserCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent register_BA_Betdaq_UserCompleted(Me, New register_BA_Betdaq_UserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/checkBetfairRegistration", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function checkBetfairRegistration(ByVal userName As String, ByVal ausUser As String) As Boolean
        ' ausUser is a String, not a Boolean, so whatever text the caller supplies is sent
        ' unchanged. Only the result is typed as xs:boolean on the wire.
        Dim results() As Object = Me.Invoke("checkBetfairRegistration", New Object() {userName, ausUser})
        ' CType of Nothing to Boolean gives False, so a missing value reads the same as a
        ' negative answer.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub checkBetfairRegistrationAsync(ByVal userName As String, ByVal ausUser As String)
        Me.checkBetfairRegistrationAsync(userName, ausUser, Nothing)
    End Sub
    
    Public Overloads Sub checkBetfairRegistrationAsync(ByVal userName As String, ByVal ausUser As String, ByVal userState As Object)
        If (Me.checkBetfairRegistrationOperationCompleted Is Nothing) Then
            Me.checkBetfairRegistrationOperationCompleted = AddressOf Me.OncheckBetfairRegistrationOperationCompleted
        End If
        ' Both strings are boxed into the argument array in the blocking method's order, userName
        ' then ausUser.
        Me.InvokeAsync("checkBetfairRegistration", New Object() {userName, ausUser}, Me.checkBetfairRegistrationOperationCompleted, userState)
    End Sub
    
    Private Sub OncheckBetfairRegistrationOperationCompleted(ByVal arg As Object)
        If (Not (Me.checkBetfairRegistrationCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The Boolean stays boxed inside Results, and no cast happens in this method. A
            ' handler sees whatever value the deserializer produced.
            RaiseEvent checkBetfairRegistrationCompleted(Me, New checkBetfairRegistrationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/checkBetfairRegistration2", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function checkBetfairRegistration2(ByVal userName As String) As String
        ' This takes only userName and returns a String, unlike checkBetfairRegistration's two
        ' arguments and Boolean result. Code switching from one to the other must change both the
        ' call and how the answer is read.
        Dim results() As Object = Me.Invoke("checkBetfairRegistration2", New Object() {userName})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub checkBetfairRegistration2Async(ByVal userName As String)
        Me.checkBetfairRegistration2Async(userName, Nothing)
    End Sub
    
    Public Overloads Sub checkBetfairRegistration2Async(ByVal userName As String, ByVal userState As Object)
        If (Me.checkBetfairRegistration2OperationCompleted Is Nothing) Then
            Me.checkBetfairRegistration2OperationCompleted = AddressOf Me.OncheckBetfairRegistration2OperationCompleted
        End If
        Me.InvokeAsync("checkBetfairRegistration2", New Object() {userName}, Me.checkBetfairRegistration2OperationCompleted, userState)
    End Sub
    
    Private Sub OncheckBetfairRegistration2OperationCompleted(ByVal arg As Object)
        If (Not (Me.checkBetfairRegistration2CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent checkBetfairRegistration2Completed(Me, New checkBetfairRegistration2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getVersion", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getVersion(ByVal app As String) As String
        ' The single app value is sent as the app element. The version text in the reply is
        ' returned unparsed, so any comparison with a local version is up to the caller.
        Dim results() As Object = Me.Invoke("getVersion", New Object() {app})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getVersionAsync(ByVal app As String)
        Me.getVersionAsync(app, Nothing)
    End Sub
    
    Public Overloads Sub getVersionAsync(ByVal app As String, ByVal userState As Object)
        If (Me.getVersionOperationCompleted Is Nothing) Then
            Me.getVersionOperationCompleted = AddressOf Me.OngetVersionOperationCompleted
        End If
        Me.InvokeAsync("getVersion", New Object() {app}, Me.getVersionOperationCompleted, userState)
    End Sub
    
    Private Sub OngetVersionOperationCompleted(ByVal arg As Object)
        If (Not (Me.getVersionCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getVersionCompleted(Me, New getVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getVersionTest", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getVersionTest(ByVal app As String) As String
        ' This has the same signature as getVersion. Only the SOAPAction and the wrapper element
        ' name differ, so which server operation answers depends on the method called, not the
        ' arguments.
        Dim results() As Object = Me.Invoke("getVersionTest", New Object() {app})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getVersionTestAsync(ByVal app As String)
        Me.getVersionTestAsync(app, Nothing)
    End Sub
    
    Public Overloads Sub getVersionTestAsync(ByVal app As String, ByVal userState As Object)
        If (Me.getVersionTestOperationCompleted Is Nothing) Then
            Me.getVersionTestOperationCompleted = AddressOf Me.OngetVersionTestOperationCompleted
        End If
        Me.InvokeAsync("getVersionTest", New Object() {app}, Me.getVersionTestOperationCompleted, userState)
    End Sub
    
    Private Sub OngetVersionTestOperationCompleted(ByVal arg As Object)
        If (Not (Me.getVersionTestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getVersionTestCompleted(Me, New getVersionTestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/isExpired", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function isExpired(ByVal app As String, ByVal appVer As String) As String
        ' The result is a String rather than a Boolean, so the caller interprets the text. A
        ' missing value comes back as Nothing, not as False, unlike checkBetfairRegistration and
        ' usePromoCode.
        Dim results() As Object = Me.Invoke("isExpired", New Object() {app, appVer})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub isExpiredAsync(ByVal app As String, ByVal appVer As String)
        Me.isExpiredAsync(app, appVer, Nothing)
    End Sub
    
    Public Overloads Sub isExpiredAsync(ByVal app As String, ByVal appVer As String, ByVal userState As Object)
        If (Me.isExpiredOperationCompleted Is Nothing) Then
            Me.isExpiredOperationCompleted = AddressOf Me.OnisExpiredOperationCompleted
        End If
        Me.InvokeAsync("isExpired", New Object() {app, appVer}, Me.isExpiredOperationCompleted, userState)
    End Sub
    
    Private Sub OnisExpiredOperationCompleted(ByVal arg As Object)
        If (Not (Me.isExpiredCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent isExpiredCompleted(Me, New isExpiredCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/setBetfairExpiry", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function setBetfairExpiry(ByVal id As String, ByVal expiry As String, ByVal password As String) As String
        ' id, expiry and password are sent in that order as three string elements. expiry is a
        ' String, so its format is whatever the caller builds; this client performs no date
        ' conversion.
        Dim results() As Object = Me.Invoke("setBetfairExpiry", New Object() {id, expiry, password})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub setBetfairExpiryAsync(ByVal id As String, ByVal expiry As String, ByVal password As String)
        Me.setBetfairExpiryAsync(id, expiry, password, Nothing)
    End Sub
    
    Public Overloads Sub setBetfairExpiryAsync(ByVal id As String, ByVal expiry As String, ByVal password As String, ByVal userState As Object)
        If (Me.setBetfairExpiryOperationCompleted Is Nothing) Then
            Me.setBetfairExpiryOperationCompleted = AddressOf Me.OnsetBetfairExpiryOperationCompleted
        End If
        ' The password is placed in the argument array alongside id and expiry. Like every
        ' argument, it is serialized into the request body when the request is written.
        Me.InvokeAsync("setBetfairExpiry", New Object() {id, expiry, password}, Me.setBetfairExpiryOperationCompleted, userState)
    End Sub
    
    Private Sub OnsetBetfairExpiryOperationCompleted(ByVal arg As Object)
        If (Not (Me.setBetfairExpiryCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent setBetfairExpiryCompleted(Me, New setBetfairExpiryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' This has the same signature and parameters as setBetfairExpiry but calls a separate
    ''' server operation. Only the operation name tells them apart.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/setBetfairExpiries", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function setBetfairExpiries(ByVal id As String, ByVal expiry As String, ByVal password As String) As String
        Dim results() As Object = Me.Invoke("setBetfairExpiries", New Object() {id, expiry, password})
        ' The three strings go out under the setBetfairExpiries wrapper element instead of
        ' setBetfairExpiry. The element names of the children stay the same, because the parameter
        ' names are the same.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub setBetfairExpiriesAsync(ByVal id As String, ByVal expiry As String, ByVal password As String)
        Me.setBetfairExpiriesAsync(id, expiry, password, Nothing)
    End Sub
    
    Public Overloads Sub setBetfairExpiriesAsync(ByVal id As String, ByVal expiry As String, ByVal password As String, ByVal userState As Object)
        If (Me.setBetfairExpiriesOperationCompleted Is Nothing) Then
            Me.setBetfairExpiriesOperationCompleted = AddressOf Me.OnsetBetfairExpiriesOperationCompleted
        End If
        ' Each of the two expiry-setting operations has its own callback field and event.
        ' Completions of the two are never confused, even when both are pending at once.
        Me.InvokeAsync("setBetfairExpiries", New Object() {id, expiry, password}, Me.setBetfairExpiriesOperationCompleted, userState)
    End Sub
    
    Private Sub OnsetBetfairExpiriesOperationCompleted(ByVal arg As Object)
        If (Not (Me.setBetfairExpiriesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent setBetfairExpiriesCompleted(Me, New setBetfairExpiriesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getBetfairExpiry", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getBetfairExpiry(ByVal vendorClientId As String) As String
        ' vendorClientId is the same parameter name usePromoCode takes first, so both operations
        ' send an element of that name in their request bodies.
        Dim results() As Object = Me.Invoke("getBetfairExpiry", New Object() {vendorClientId})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getBetfairExpiryAsync(ByVal vendorClientId As String)
        Me.getBetfairExpiryAsync(vendorClientId, Nothing)
    End Sub
    
    Public Overloads Sub getBetfairExpiryAsync(ByVal vendorClientId As String, ByVal userState As Object)
        If (Me.getBetfairExpiryOperationCompleted Is Nothing) Then
            Me.getBetfairExpiryOperationCompleted = AddressOf Me.OngetBetfairExpiryOperationCompleted
        End If
        Me.InvokeAsync("getBetfairExpiry", New Object() {vendorClientId}, Me.getBetfairExpiryOperationCompleted, userState)
    End Sub
    
    Private Sub OngetBetfairExpiryOperationCompleted(ByVal arg As Object)
        If (Not (Me.getBetfairExpiryCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getBetfairExpiryCompleted(Me, New getBetfairExpiryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/usePromoCode", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function usePromoCode(ByVal vendorClientId As String, ByVal promoCode As String) As Boolean
        Dim results() As Object = Me.Invoke("usePromoCode", New Object() {vendorClientId, promoCode})
        ' As with checkBetfairRegistration, a missing result converts to False and cannot be
        ' told apart from a rejected code.
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub usePromoCodeAsync(ByVal vendorClientId As String, ByVal promoCode As String)
        Me.usePromoCodeAsync(vendorClientId, promoCode, Nothing)
    End Sub
    
    Public Overloads Sub usePromoCodeAsync(ByVal vendorClientId As String, ByVal promoCode As String, ByVal userState As Object)
        If (Me.usePromoCodeOperationCompleted Is Nothing) Then
            Me.usePromoCodeOperationCompleted = AddressOf Me.OnusePromoCodeOperationCompleted
        End If
        ' The two values are sent as vendorClientId then promoCode. The boxed Boolean result
        ' reaches the handler uncast, inside Results.
        Me.InvokeAsync("usePromoCode", New Object() {vendorClientId, promoCode}, Me.usePromoCodeOperationCompleted, userState)
    End Sub
    
    Private Sub OnusePromoCodeOperationCompleted(ByVal arg As Object)
        If (Not (Me.usePromoCodeCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent usePromoCodeCompleted(Me, New usePromoCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/registerBetfairUser", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function registerBetfairUser(ByVal firstName As String, ByVal lastName As String, ByVal emailAddr As String, ByVal userName As String, ByVal country As String, ByVal options As String, ByVal searchTerms As String) As String
        ' This is the longest argument list among the registration calls. options and
        ' searchTerms go last, after country.
        Dim results() As Object = Me.Invoke("registerBetfairUser", New Object() {firstName, lastName, emailAddr, userName, country, options, searchTerms})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub registerBetfairUserAsync(ByVal firstName As String, ByVal lastName As String, ByVal emailAddr As String, ByVal userName As String, ByVal country As String, ByVal options As String, ByVal searchTerms As String)
        Me.registerBetfairUserAsync(firstName, lastName, emailAddr, userName, country, options, searchTerms, Nothing)
    End Sub
    
    Public Overloads Sub registerBetfairUserAsync(ByVal firstName As String, ByVal lastName As String, ByVal emailAddr As String, ByVal userName As String, ByVal country As String, ByVal options As String, ByVal searchTerms As String, ByVal userState As Object)
        If (Me.registerBetfairUserOperationCompleted Is Nothing) Then
            Me.registerBetfairUserOperationCompleted = AddressOf Me.OnregisterBetfairUserOperationCompleted
        End If
        ' The first five values are in the same order as register_BA_Betdaq_User's arguments.
        ' options and searchTerms are the only extra elements, and they must stay after country.
        Me.InvokeAsync("registerBetfairUser", New Object() {firstName, lastName, emailAddr, userName, country, options, searchTerms}, Me.registerBetfairUserOperationCompleted, userState)
    End Sub
    
    Private Sub OnregisterBetfairUserOperationCompleted(ByVal arg As Object)
        If (Not (Me.registerBetfairUserCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent registerBetfairUserCompleted(Me, New registerBetfairUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getSubToken", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getSubToken(ByVal clientId As String, ByVal betfairUserName As String) As String
        ' The values are sent as clientId then betfairUserName. The token string is returned
        ' without being stored in this class, so every call makes a fresh request to the server.
        Dim results() As Object = Me.Invoke("getSubToken", New Object() {clientId, betfairUserName})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getSubTokenAsync(ByVal clientId As String, ByVal betfairUserName As String)
        Me.getSubTokenAsync(clientId, betfairUserName, Nothing)
    End Sub
    
    Public Overloads Sub getSubTokenAsync(ByVal clientId As String, ByVal betfairUserName As String, ByVal userState As Object)
        If (Me.getSubTokenOperationCompleted Is Nothing) Then
            Me.getSubTokenOperationCompleted = AddressOf Me.OngetSubTokenOperationCompleted
        End If
        Me.InvokeAsync("getSubToken", New Object() {clientId, betfairUserName}, Me.getSubTokenOperationCompleted, userState)
    End Sub
    
    Private Sub OngetSubTokenOperationCompleted(ByVal arg As Object)
        If (Not (Me.getSubTokenCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getSubTokenCompleted(Me, New getSubTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getCountries", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getCountries() As String()
        ' New Object(-1) {} is a zero-length argument array, because this operation takes no
        ' parameters.
        Dim results() As Object = Me.Invoke("getCountries", New Object(-1) {})
        ' The deserializer builds the array from the repeated child elements of the response. The
        ' cast then returns that array reference without copying it.
        Return CType(results(0),String())
    End Function
    
    Public Overloads Sub getCountriesAsync()
        Me.getCountriesAsync(Nothing)
    End Sub
    
    Public Overloads Sub getCountriesAsync(ByVal userState As Object)
        If (Me.getCountriesOperationCompleted Is Nothing) Then
            Me.getCountriesOperationCompleted = AddressOf Me.OngetCountriesOperationCompleted
        End If
        ' Like getRaldadorMessageAsync, this sends an empty wrapper element. Completions arrive
        ' only through getCountriesCompleted.
        Me.InvokeAsync("getCountries", New Object(-1) {}, Me.getCountriesOperationCompleted, userState)
    End Sub
    
    Private Sub OngetCountriesOperationCompleted(ByVal arg As Object)
        If (Not (Me.getCountriesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getCountriesCompleted(Me, New getCountriesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getBetdaqMetaData", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getBetdaqMetaData(ByVal marketId As String) As String()
        Dim results() As Object = Me.Invoke("getBetdaqMetaData", New Object() {marketId})
        ' One marketId goes in and a String array comes out. The meaning of each array position is
        ' set by the server; this client only passes the array through.
        Return CType(results(0),String())
    End Function
    
    Public Overloads Sub getBetdaqMetaDataAsync(ByVal marketId As String)
        Me.getBetdaqMetaDataAsync(marketId, Nothing)
    End Sub
    
    Public Overloads Sub getBetdaqMetaDataAsync(ByVal marketId As String, ByVal userState As Object)
        If (Me.getBetdaqMetaDataOperationCompleted Is Nothing) Then
            Me.getBetdaqMetaDataOperationCompleted = AddressOf Me.OngetBetdaqMetaDataOperationCompleted
        End If
        Me.InvokeAsync("getBetdaqMetaData", New Object() {marketId}, Me.getBetdaqMetaDataOperationCompleted, userState)
    End Sub
    
    Private Sub OngetBetdaqMetaDataOperationCompleted(ByVal arg As Object)
        If (Not (Me.getBetdaqMetaDataCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getBetdaqMetaDataCompleted(Me, New getBetdaqMetaDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getRaceTimes", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getRaceTimes() As String
        Dim results() As Object = Me.Invoke("getRaceTimes", New Object(-1) {})
        ' There are no arguments and a single String result. Any structure inside that string is
        ' left for the caller to parse.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getRaceTimesAsync()
        Me.getRaceTimesAsync(Nothing)
    End Sub
    
    Public Overloads Sub getRaceTimesAsync(ByVal userState As Object)
        If (Me.getRaceTimesOperationCompleted Is Nothing) Then
            Me.getRaceTimesOperationCompleted = AddressOf Me.OngetRaceTimesOperationCompleted
        End If
        Me.InvokeAsync("getRaceTimes", New Object(-1) {}, Me.getRaceTimesOperationCompleted, userState)
    End Sub
    
    Private Sub OngetRaceTimesOperationCompleted(ByVal arg As Object)
        If (Not (Me.getRaceTimesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getRaceTimesCompleted(Me, New getRaceTimesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The return element is declared base64Binary, so the file travels as base64 text and is
    ''' decoded to bytes during deserialization. Base64 uses four characters for every three bytes,
    ''' so a 300,000-byte file arrives as 400,000 characters of text.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getFile", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getFile(ByVal filename As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        ' filename is sent as a plain string element. No path checking or escaping is done on this
        ' side.
        Dim results() As Object = Me.Invoke("getFile", New Object() {filename})
        ' The cast returns the decoded array directly. An absent return element leaves Nothing, so
        ' callers should test for Nothing before reading the length or the bytes.
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub getFileAsync(ByVal filename As String)
        Me.getFileAsync(filename, Nothing)
    End Sub
    
    Public Overloads Sub getFileAsync(ByVal filename As String, ByVal userState As Object)
        If (Me.getFileOperationCompleted Is Nothing) Then
            Me.getFileOperationCompleted = AddressOf Me.OngetFileOperationCompleted
        End If
        Me.InvokeAsync("getFile", New Object() {filename}, Me.getFileOperationCompleted, userState)
    End Sub
    
    Private Sub OngetFileOperationCompleted(ByVal arg As Object)
        If (Not (Me.getFileCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getFileCompleted(Me, New getFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/GetFileOfficialBA", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetFileOfficialBA(ByVal filename As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        ' This has the same shape as getFile. The four single-filename file operations differ only
        ' by their names and SOAPAction values.
        Dim results() As Object = Me.Invoke("GetFileOfficialBA", New Object() {filename})
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub GetFileOfficialBAAsync(ByVal filename As String)
        Me.GetFileOfficialBAAsync(filename, Nothing)
    End Sub
    
    Public Overloads Sub GetFileOfficialBAAsync(ByVal filename As String, ByVal userState As Object)
        If (Me.GetFileOfficialBAOperationCompleted Is Nothing) Then
            Me.GetFileOfficialBAOperationCompleted = AddressOf Me.OnGetFileOfficialBAOperationCompleted
        End If
        Me.InvokeAsync("GetFileOfficialBA", New Object() {filename}, Me.GetFileOfficialBAOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetFileOfficialBAOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetFileOfficialBACompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetFileOfficialBACompleted(Me, New GetFileOfficialBACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/GetFile_BA_Betdaq_Beta", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetFile_BA_Betdaq_Beta(ByVal filename As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        ' This takes one filename and returns bytes, like getFile. It differs from
        ' GetFile_BA_Betdaq only in the operation name, which is easy to confuse when editing.
        Dim results() As Object = Me.Invoke("GetFile_BA_Betdaq_Beta", New Object() {filename})
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub GetFile_BA_Betdaq_BetaAsync(ByVal filename As String)
        Me.GetFile_BA_Betdaq_BetaAsync(filename, Nothing)
    End Sub
    
    Public Overloads Sub GetFile_BA_Betdaq_BetaAsync(ByVal filename As String, ByVal userState As Object)
        If (Me.GetFile_BA_Betdaq_BetaOperationCompleted Is Nothing) Then
            Me.GetFile_BA_Betdaq_BetaOperationCompleted = AddressOf Me.OnGetFile_BA_Betdaq_BetaOperationCompleted
        End If
        ' Each file operation has its own callback field and event, so a handler on
        ' GetFile_BA_BetdaqCompleted never receives the result of a GetFile_BA_Betdaq_Beta call.
        Me.InvokeAsync("GetFile_BA_Betdaq_Beta", New Object() {filename}, Me.GetFile_BA_Betdaq_BetaOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetFile_BA_Betdaq_BetaOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetFile_BA_Betdaq_BetaCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetFile_BA_Betdaq_BetaCompleted(Me, New GetFile_BA_Betdaq_BetaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/GetFile_BA_Betdaq", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetFile_BA_Betdaq(ByVal filename As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        Dim results() As Object = Me.Invoke("GetFile_BA_Betdaq", New Object() {filename})
        ' As with the other file calls, the whole decoded file is returned as one array. No size
        ' limit or partial result is handled in this method.
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub GetFile_BA_BetdaqAsync(ByVal filename As String)
        Me.GetFile_BA_BetdaqAsync(filename, Nothing)
    End Sub
    
    Public Overloads Sub GetFile_BA_BetdaqAsync(ByVal filename As String, ByVal userState As Object)
        If (Me.GetFile_BA_BetdaqOperationCompleted Is Nothing) Then
            Me.GetFile_BA_BetdaqOperationCompleted = AddressOf Me.OnGetFile_BA_BetdaqOperationCompleted
        End If
        Me.InvokeAsync("GetFile_BA_Betdaq", New Object() {filename}, Me.GetFile_BA_BetdaqOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetFile_BA_BetdaqOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetFile_BA_BetdaqCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetFile_BA_BetdaqCompleted(Me, New GetFile_BA_BetdaqCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getLatestSoccerScores", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getLatestSoccerScores() As String
        ' There are no arguments and a single String result. An absent return element gives
        ' Nothing rather than an empty string.
        Dim results() As Object = Me.Invoke("getLatestSoccerScores", New Object(-1) {})
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub getLatestSoccerScoresAsync()
        Me.getLatestSoccerScoresAsync(Nothing)
    End Sub
    
    Public Overloads Sub getLatestSoccerScoresAsync(ByVal userState As Object)
        If (Me.getLatestSoccerScoresOperationCompleted Is Nothing) Then
            Me.getLatestSoccerScoresOperationCompleted = AddressOf Me.OngetLatestSoccerScoresOperationCompleted
        End If
        Me.InvokeAsync("getLatestSoccerScores", New Object(-1) {}, Me.getLatestSoccerScoresOperationCompleted, userState)
    End Sub
    
    Private Sub OngetLatestSoccerScoresOperationCompleted(ByVal arg As Object)
        If (Not (Me.getLatestSoccerScoresCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getLatestSoccerScoresCompleted(Me, New getLatestSoccerScoresCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/listHistoricalFiles", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function listHistoricalFiles(ByVal sport As String, ByVal eventDate As String) As String()
        ' eventDate is a String here, unlike getSilks's Date. No xs:dateTime conversion happens,
        ' so the caller chooses the text format.
        Dim results() As Object = Me.Invoke("listHistoricalFiles", New Object() {sport, eventDate})
        Return CType(results(0),String())
    End Function
    
    Public Overloads Sub listHistoricalFilesAsync(ByVal sport As String, ByVal eventDate As String)
        Me.listHistoricalFilesAsync(sport, eventDate, Nothing)
    End Sub
    
    Public Overloads Sub listHistoricalFilesAsync(ByVal sport As String, ByVal eventDate As String, ByVal userState As Object)
        If (Me.listHistoricalFilesOperationCompleted Is Nothing) Then
            Me.listHistoricalFilesOperationCompleted = AddressOf Me.OnlistHistoricalFilesOperationCompleted
        End If
        ' sport and eventDate are boxed in that order. The listing arrives as a String array in
        ' Results, uncast, for the handler to read.
        Me.InvokeAsync("listHistoricalFiles", New Object() {sport, eventDate}, Me.listHistoricalFilesOperationCompleted, userState)
    End Sub
    
    Private Sub OnlistHistoricalFilesOperationCompleted(ByVal arg As Object)
        If (Not (Me.listHistoricalFilesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent listHistoricalFilesCompleted(Me, New listHistoricalFilesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://www.launcher-service.example/getHistoricalFile", RequestNamespace:="https://www.launcher-service.example/", ResponseNamespace:="https://www.launcher-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function getHistoricalFile(ByVal sport As String, ByVal eventDate As String, ByVal fileName As String) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
        ' The arguments are the same sport and eventDate as listHistoricalFiles, in the same
        ' order, followed by fileName. Element names come from these three parameter names.
        Dim results() As Object = Me.Invoke("getHistoricalFile", New Object() {sport, eventDate, fileName})
        ' The decoded bytes are returned whole. An absent element gives Nothing, the same as for
        ' the other file operations.
        Return CType(results(0),Byte())
    End Function
    
    Public Overloads Sub getHistoricalFileAsync(ByVal sport As String, ByVal eventDate As String, ByVal fileName As String)
        Me.getHistoricalFileAsync(sport, eventDate, fileName, Nothing)
    End Sub
    
    Public Overloads Sub getHistoricalFileAsync(ByVal sport As String, ByVal eventDate As String, ByVal fileName As String, ByVal userState As Object)
        If (Me.getHistoricalFileOperationCompleted Is Nothing) Then
            Me.getHistoricalFileOperationCompleted = AddressOf Me.OngetHistoricalFileOperationCompleted
        End If
        ' Three values are boxed here, matching the blocking getHistoricalFile's parameter order
        ' exactly.
        Me.InvokeAsync("getHistoricalFile", New Object() {sport, eventDate, fileName}, Me.getHistoricalFileOperationCompleted, userState)
    End Sub
    
    Private Sub OngetHistoricalFileOperationCompleted(ByVal arg As Object)
        If (Not (Me.getHistoricalFileCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results holds the boxed byte array. Because it is not cast here, a handler must cast
            ' it itself, or use the args type, before reading the bytes.
            RaiseEvent getHistoricalFileCompleted(Me, New getHistoricalFileCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' This cancels only the pending call whose userState matches the argument. A call started
    ''' without a userState is keyed by Nothing.
    ''' </summary>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' After cancellation the Completed event can still fire, with Cancelled set to True.
        ' Handlers should check Cancelled before reading results.
        MyBase.CancelAsync(userState)
    End Sub
    
    ''' <summary>
    ''' Locality is decided by the parsed URL's port and host alone. Path and scheme play no part,
    ''' so an https URL on localhost port 44300 also counts as local. Only the constructor and the
    ''' Url setter call this.
    ''' </summary>
    Private Function IsLocalFileSystemWebService(ByVal serviceUrl As String) As Boolean
        ' A null URL returns False before parsing, so the constructor and the Url setter can
        ' call this while the base Url is still unset.
        If ((serviceUrl Is Nothing)  _
                    OrElse (serviceUrl Is String.Empty)) Then
            ' Returning False here means an unset URL never turns default credentials on in the
            ' constructor, and never counts as a local old URL in the setter.
            Return false
        End If
        ' A relative or malformed URL throws UriFormatException here. Any Url assignment or
        ' construction that reaches this line with such a value fails.
        Dim wsUri As System.Uri = New System.Uri(serviceUrl)
        ' This compares the host as text, so an IP loopback address or a machine name never
        ' counts as local.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            ' For example, localhost with port 1024 returns True, while the same host with port
            ' 1023 falls through to False.
            Return true
        End If
        ' Every other host, and localhost on any port below 1024, including the implied 80 for
        ' http or 443 for https, ends here with False.
        Return false
    End Function
End Class

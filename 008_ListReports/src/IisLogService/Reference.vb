' Wraps four SOAP operations of a remote web service in a SoapHttpClientProtocol proxy, and offers
' each one both as a blocking call and as an event-based asynchronous call. A blocking method
' passes the operation name and its arguments to Invoke, then casts the first returned object to
' String. An asynchronous method gives InvokeAsync a cached callback, which turns the framework's
' InvokeCompletedEventArgs into an operation-specific event-args object and raises the matching
' Completed event. Each event-args class keeps the raw results array and returns the string
' through Result only after checking for failure or cancellation. The constructor reads the
' endpoint from application settings and turns on default credentials when that endpoint is a
' localhost address on a port of 1024 or above.
Imports ListReports
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.IisLogService

    ''' <summary>
    ''' The binding attribute ties the proxy to one named SOAP binding and namespace, and all four
    ''' web methods below use that namespace for both request and response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="IISDataServiceSoap", [Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")>  _
    Public Class IisLogClient
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Callback delegates, one per operation, are created on the first asynchronous call and
        ''' reused afterwards, so each InvokeAsync for an operation gets the same delegate instance.
        ''' </summary>
        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        Private GetIISLogTypeOperationCompleted As System.Threading.SendOrPostCallback

        Private GetIISLogFilePathOperationCompleted As System.Threading.SendOrPostCallback

        Private GetIISLogFormatOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once credentials count as chosen on purpose, either through the
        ''' DefaultCredentialsEnabled setter or because the starting URL was not local. While it is
        ''' false, moving ServiceUrl from a local to a non-local address turns default credentials
        ''' off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' Assigning through ServiceUrl rather than Url runs the credential check in its setter
            ' before the address is stored.
            Me.ServiceUrl = Global.ListReports.My.MySettings.Default.Pelvera_ARKSP_Reporting_ARKSPWindowsManagement_IISDataService
            If (Me.IsLocalFileSystemWebService(Me.ServiceUrl) = true) Then
                Me.DefaultCredentialsEnabled = true
                ' This must follow the DefaultCredentialsEnabled assignment, whose setter sets the
                ' flag to true. Resetting it to false lets a later switch to a remote ServiceUrl
                ' turn default credentials off.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Property ServiceUrl() As String
            Get
                Return Me.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(Me.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    Me.UseDefaultCredentials = false
                End If
                Me.Url = value
            End Set
        End Property

        Public Property DefaultCredentialsEnabled() As Boolean
            Get
                Return Me.UseDefaultCredentials
            End Get
            Set
                Me.UseDefaultCredentials = value
                ' Marks the choice as explicit, so later ServiceUrl changes no longer override it.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        ''' <summary>
        ''' Each event fires when the matching asynchronous call completes. Handlers read the
        ''' outcome from the event args, whose Result throws if the call failed or was cancelled.
        ''' </summary>
        Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler

        Public Event GetIISLogTypeCompleted As GetIISLogTypeCompletedEventHandler

        Public Event GetIISLogFilePathCompleted As GetIISLogFilePathCompletedEventHandler

        Public Event GetIISLogFormatCompleted As GetIISLogFormatCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/HelloWorld", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' Invoke builds a wrapped, literal request for the action named in the attribute
            ' above. The argument array is empty because the operation takes no parameters, and
            ' element 0 of the results holds the return value.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub

        ''' <summary>
        ''' userState identifies this call to the Completed handler and to CancelOperation. The
        ''' shorter overload passes Nothing.
        ''' </summary>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub

        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            ' HelloWorldCompletedEvent is the hidden delegate field Visual Basic creates for the
            ' event. When no handler is attached, the result is dropped without building event
            ' args.
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                ' The framework hands the SendOrPostCallback its InvokeCompletedEventArgs typed as
                ' Object, so it is cast back before its results, error, cancelled flag and state
                ' are copied.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetIISLogType", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetIISLogType(ByVal machineName As String) As String
            ' machineName is sent as the only parameter of the wrapped request. A missing response
            ' value casts to Nothing rather than throwing.
            Dim results() As Object = Me.Invoke("GetIISLogType", New Object() {machineName})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetIISLogTypeAsync(ByVal machineName As String)
            Me.GetIISLogTypeAsync(machineName, Nothing)
        End Sub

        ''' <summary>
        ''' Same pattern as HelloWorldAsync, with machineName carried in the argument array so it
        ''' reaches the service unchanged.
        ''' </summary>
        Public Overloads Sub GetIISLogTypeAsync(ByVal machineName As String, ByVal userState As Object)
            If (Me.GetIISLogTypeOperationCompleted Is Nothing) Then
                Me.GetIISLogTypeOperationCompleted = AddressOf Me.OnGetIISLogTypeOperationCompleted
            End If
            Me.InvokeAsync("GetIISLogType", New Object() {machineName}, Me.GetIISLogTypeOperationCompleted, userState)
        End Sub

        Private Sub OnGetIISLogTypeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetIISLogTypeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetIISLogTypeCompleted(Me, New GetIISLogTypeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetIISLogFilePath", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetIISLogFilePath(ByVal logType As String) As String
            ' Unlike the other two parameterised operations, this one sends a log type string
            ' rather than a machine name.
            Dim results() As Object = Me.Invoke("GetIISLogFilePath", New Object() {logType})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetIISLogFilePathAsync(ByVal logType As String)
            Me.GetIISLogFilePathAsync(logType, Nothing)
        End Sub

        Public Overloads Sub GetIISLogFilePathAsync(ByVal logType As String, ByVal userState As Object)
            If (Me.GetIISLogFilePathOperationCompleted Is Nothing) Then
                Me.GetIISLogFilePathOperationCompleted = AddressOf Me.OnGetIISLogFilePathOperationCompleted
            End If
            Me.InvokeAsync("GetIISLogFilePath", New Object() {logType}, Me.GetIISLogFilePathOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raises GetIISLogFilePathCompleted only when a handler is attached, wrapping the
        ''' framework results in the operation's own event-args type.
        ''' </summary>
        Private Sub OnGetIISLogFilePathOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetIISLogFilePathCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetIISLogFilePathCompleted(Me, New GetIISLogFilePathCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetIISLogFormat", RequestNamespace:="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace:="http://schemas.microsoft.com/sharepoint/soap/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetIISLogFormat(ByVal machineName As String) As String
            Dim results() As Object = Me.Invoke("GetIISLogFormat", New Object() {machineName})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub GetIISLogFormatAsync(ByVal machineName As String)
            Me.GetIISLogFormatAsync(machineName, Nothing)
        End Sub

        Public Overloads Sub GetIISLogFormatAsync(ByVal machineName As String, ByVal userState As Object)
            If (Me.GetIISLogFormatOperationCompleted Is Nothing) Then
                Me.GetIISLogFormatOperationCompleted = AddressOf Me.OnGetIISLogFormatOperationCompleted
            End If
            Me.InvokeAsync("GetIISLogFormat", New Object() {machineName}, Me.GetIISLogFormatOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Builds the event args from the same four values as the other callbacks, so handlers see
        ''' error, cancellation and state in one consistent shape.
        ''' </summary>
        Private Sub OnGetIISLogFormatOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetIISLogFormatCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetIISLogFormatCompleted(Me, New GetIISLogFormatCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels a pending asynchronous call that was started with the same userState object. Its
        ''' Completed event then reports the call as cancelled, and reading Result throws.
        ''' </summary>
        Public Sub CancelOperation(ByVal userState As Object)
            Me.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Completion data for HelloWorldAsync, passed to HelloWorldCompleted handlers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw results array from the call, of which only element 0 is read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Declared Friend, so only code in this assembly, such as the proxy's completion
        ''' callbacks, can construct it. The base class keeps the error, the cancelled flag and the
        ''' user state.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so results is read only after a
                ' successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for GetIISLogTypeAsync, built the same way as the other event-args classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetIISLogTypeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Checks for error or cancellation before touching results, which may not hold a
                ' value if the call failed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for GetIISLogFilePathAsync.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetIISLogFilePathCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Reading Result after a failed call rethrows instead of returning a string.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for GetIISLogFormatAsync.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetIISLogFormatCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Checks for error or cancellation first; on success the first result element is
                ' cast to String, and a missing value gives Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

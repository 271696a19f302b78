' Calls four remote SOAP operations: getClientCount, getClientList and setClient answer with a
' Client object, while linkageOffice answers with a plain string. Every operation takes a version
' string and an attestation key first. setClient adds a DataSet to send, and linkageOffice adds
' type and status strings. clientOperator inherits SoapHttpClientProtocol and exposes each
' operation as a blocking call, a Begin/End pair and an event-based Async call whose completion is
' raised as a typed event. Url and UseDefaultCredentials share a flag that decides whether a URL
' change may switch default credentials off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Tnes.WebService.ClientOperator
    
    ''' <summary>
    ''' Holds no state beyond the endpoint, the credential flag and the cached callbacks.
    ''' Subscribers attached to an event receive every completion of that operation on this
    ''' instance, whichever caller started it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="clientOperatorSoap", [Namespace]:="http://www2.service.example/webservice/clientoperator/clientOperator")>  _
    Public Class clientOperator
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback delegate for getClientCountAsync, built on its first use and kept for all later
        ''' ones; the next two fields serve getClientList and setClient the same way.
        ''' </summary>
        Private getClientCountOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getClientListOperationCompleted As System.Threading.SendOrPostCallback
        
        Private setClientOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Callback delegate for linkageOfficeAsync, built and reused in the same way as the fields
        ''' above.
        ''' </summary>
        Private linkageOfficeOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether the credential setting is the caller's; once True, changing Url never
        ''' alters UseDefaultCredentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Assigns the fixed service URL through the shadowed setter rather than the base property,
        ''' so the same credential logic runs as for any later change.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = "http://wwwsv1/webservice/clientoperator/clientOperator.asmx"
            ' With no explicit port in the fixed URL, Uri gives 80 for http, which is below 1024,
            ' so this check is False and the Else branch runs.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must follow the line above, whose shadowed setter has just set the flag to True.
                ' Clearing it marks default credentials as switched on by the client itself.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A remote starting URL fixes the credential setting for good, because the flag is
                ' never cleared after construction.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Every write, from the constructor or a caller, runs the check below before the base URL
        ''' changes.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Trace: with the old URL on localhost port 5000, the flag False, and a new URL on
                ' another host, all three tests are True, so default credentials go off. If the
                ' caller had set UseDefaultCredentials, the second test fails and nothing changes.
                ' The new value is parsed only when the first two tests pass.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes the base property directly so the flag stays False; going through the
                    ' shadowed setter would record this as the caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' Assigned last, because the check above reads the old URL from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadowed so that writes from outside mark the setting as chosen by the caller.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' Raised even when the value is unchanged, so any assignment ends the automatic
                ' handling in the Url setter.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised when getClientCountAsync finishes, with success, failure and cancellation all
        ''' reported through the args; the other three events follow the same rule for their
        ''' operations.
        ''' </summary>
        Public Event getClientCountCompleted As getClientCountCompletedEventHandler
        
        Public Event getClientListCompleted As getClientListCompletedEventHandler
        
        Public Event setClientCompleted As setClientCompletedEventHandler
        
        Public Event linkageOfficeCompleted As linkageOfficeCompletedEventHandler
        
        ''' <summary>
        ''' The name passed to Invoke must equal this method's name, since the base class finds the
        ''' message layout and SOAP action from the method carrying this attribute.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www2.service.example/webservice/clientoperator/clientOperator/getClientCount", RequestNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", ResponseNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClientCount(ByVal version As String, ByVal attestationKey As String) As Client
            ' The object array is sent in parameter order, version first. The call blocks, and any
            ' fault or transport failure is thrown from here.
            Dim results() As Object = Me.Invoke("getClientCount", New Object() {version, attestationKey})
            ' Element 0 of the result array is the deserialized return value.
            Return CType(results(0),Client)
        End Function
        
        ''' <summary>
        ''' Begins the call and returns at once, and the caller's callback runs when it ends.
        ''' EndgetClientCount must then be called with the same IAsyncResult to obtain the Client.
        ''' </summary>
        Public Function BegingetClientCount(ByVal version As String, ByVal attestationKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getClientCount", New Object() {version, attestationKey}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits if the call is still running, then returns its Client or throws its error.
        ''' </summary>
        Public Function EndgetClientCount(ByVal asyncResult As System.IAsyncResult) As Client
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Client)
        End Function
        
        Public Overloads Sub getClientCountAsync(ByVal version As String, ByVal attestationKey As String)
            Me.getClientCountAsync(version, attestationKey, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is handed back in the completed event and is what CancelAsync matches on, so
        ''' give distinct values to calls that must be told apart.
        ''' </summary>
        Public Overloads Sub getClientCountAsync(ByVal version As String, ByVal attestationKey As String, ByVal userState As Object)
            If (Me.getClientCountOperationCompleted Is Nothing) Then
                Me.getClientCountOperationCompleted = AddressOf Me.OngetClientCountOperationCompleted
            End If
            ' Returns at once. The completion is posted through the synchronization context
            ' current when this runs, so a UI caller gets the event on its own thread.
            Me.InvokeAsync("getClientCount", New Object() {version, attestationKey}, Me.getClientCountOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished getClientCountAsync call and repackages the base args as
        ''' getClientCountCompletedEventArgs.
        ''' </summary>
        Private Sub OngetClientCountOperationCompleted(ByVal arg As Object)
            ' Checks the event's delegate field, so no args are built when nobody listens; the
            ' call's outcome, error included, then goes no further.
            If (Not (Me.getClientCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getClientCountCompleted(Me, New getClientCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same inputs and pattern as getClientCount; only the operation name, and so the server
        ''' action, differs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www2.service.example/webservice/clientoperator/clientOperator/getClientList", RequestNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", ResponseNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getClientList(ByVal version As String, ByVal attestationKey As String) As Client
            Dim results() As Object = Me.Invoke("getClientList", New Object() {version, attestationKey})
            Return CType(results(0),Client)
        End Function
        
        Public Function BegingetClientList(ByVal version As String, ByVal attestationKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getClientList", New Object() {version, attestationKey}, callback, asyncState)
        End Function
        
        Public Function EndgetClientList(ByVal asyncResult As System.IAsyncResult) As Client
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Client)
        End Function
        
        Public Overloads Sub getClientListAsync(ByVal version As String, ByVal attestationKey As String)
            Me.getClientListAsync(version, attestationKey, Nothing)
        End Sub
        
        Public Overloads Sub getClientListAsync(ByVal version As String, ByVal attestationKey As String, ByVal userState As Object)
            If (Me.getClientListOperationCompleted Is Nothing) Then
                Me.getClientListOperationCompleted = AddressOf Me.OngetClientListOperationCompleted
            End If
            Me.InvokeAsync("getClientList", New Object() {version, attestationKey}, Me.getClientListOperationCompleted, userState)
        End Sub
        
        Private Sub OngetClientListOperationCompleted(ByVal arg As Object)
            If (Not (Me.getClientListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getClientListCompleted(Me, New getClientListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a DataSet along with the version and key; the DataSet is serialized into the
        ''' request body, and the reply is again a Client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www2.service.example/webservice/clientoperator/clientOperator/setClient", RequestNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", ResponseNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function setClient(ByVal version As String, ByVal attestationKey As String, ByVal data As DataSet) As Client
            ' The array order version, attestationKey, data must match the method's parameter
            ' order, because the base class maps array positions onto the SOAP body elements.
            Dim results() As Object = Me.Invoke("setClient", New Object() {version, attestationKey, data})
            Return CType(results(0),Client)
        End Function
        
        Public Function BeginsetClient(ByVal version As String, ByVal attestationKey As String, ByVal data As DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("setClient", New Object() {version, attestationKey, data}, callback, asyncState)
        End Function
        
        Public Function EndsetClient(ByVal asyncResult As System.IAsyncResult) As Client
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Client)
        End Function
        
        Public Overloads Sub setClientAsync(ByVal version As String, ByVal attestationKey As String, ByVal data As DataSet)
            Me.setClientAsync(version, attestationKey, data, Nothing)
        End Sub
        
        Public Overloads Sub setClientAsync(ByVal version As String, ByVal attestationKey As String, ByVal data As DataSet, ByVal userState As Object)
            If (Me.setClientOperationCompleted Is Nothing) Then
                Me.setClientOperationCompleted = AddressOf Me.OnsetClientOperationCompleted
            End If
            Me.InvokeAsync("setClient", New Object() {version, attestationKey, data}, Me.setClientOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Same repackaging as for getClientCount, raising setClientCompleted with the base
        ''' results, error, cancellation flag and user state.
        ''' </summary>
        Private Sub OnsetClientOperationCompleted(ByVal arg As Object)
            If (Not (Me.setClientCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent setClientCompleted(Me, New setClientCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other three operations, this one answers with a bare string, so no Client
        ''' wrapper comes back.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www2.service.example/webservice/clientoperator/clientOperator/linkageOffice", RequestNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", ResponseNamespace:="http://www2.service.example/webservice/clientoperator/clientOperator", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function linkageOffice(ByVal version As String, ByVal attestationKey As String, ByVal type As String, ByVal status As String) As String
            Dim results() As Object = Me.Invoke("linkageOffice", New Object() {version, attestationKey, type, status})
            ' Element 0 holds the string reply as deserialized from the response.
            Return CType(results(0),String)
        End Function
        
        Public Function BeginlinkageOffice(ByVal version As String, ByVal attestationKey As String, ByVal type As String, ByVal status As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("linkageOffice", New Object() {version, attestationKey, type, status}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the call begun by BeginlinkageOffice and returns its string or throws its
        ''' error.
        ''' </summary>
        Public Function EndlinkageOffice(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub linkageOfficeAsync(ByVal version As String, ByVal attestationKey As String, ByVal type As String, ByVal status As String)
            Me.linkageOfficeAsync(version, attestationKey, type, status, Nothing)
        End Sub
        
        ''' <summary>
        ''' The four inputs travel in the order version, attestationKey, type, status, the same as
        ''' in the synchronous linkageOffice.
        ''' </summary>
        Public Overloads Sub linkageOfficeAsync(ByVal version As String, ByVal attestationKey As String, ByVal type As String, ByVal status As String, ByVal userState As Object)
            If (Me.linkageOfficeOperationCompleted Is Nothing) Then
                Me.linkageOfficeOperationCompleted = AddressOf Me.OnlinkageOfficeOperationCompleted
            End If
            Me.InvokeAsync("linkageOffice", New Object() {version, attestationKey, type, status}, Me.linkageOfficeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Builds linkageOfficeCompletedEventArgs from the base results, whose element 0 is the
        ''' string reply.
        ''' </summary>
        Private Sub OnlinkageOfficeOperationCompleted(ByVal arg As Object)
            If (Not (Me.linkageOfficeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent linkageOfficeCompleted(Me, New linkageOfficeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Stops the pending Async call that was started with this userState, whichever of the four
        ''' operations it was; its completion reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' A URL counts as local only with host localhost, in any letter case, and a port of 1024
        ''' or above; any other host, or a lower port, is remote.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A missing URL is treated as remote without any parsing.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' Needs an absolute URL, because a relative or malformed value makes the Uri
            ' constructor throw. When that happens inside the Url setter, the base URL is left
            ' unchanged.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' For example, an https URL on localhost without a port reports 443 and is remote,
            ' while the same host on port 8080 is local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' Reply type for getClientCount, getClientList and setClient, filled by XML deserialization.
    ''' Each property needs a public getter and setter for the serializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18060"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www2.service.example/webservice/clientoperator/clientOperator")>  _
    Public Class Client
        
        ''' <summary>
        ''' Count arrives as text, so callers must parse it themselves. It stays Nothing when the
        ''' reply lacks that element.
        ''' </summary>
        Private countField As String
        
        ''' <summary>
        ''' DataSet carried in the reply's Data element.
        ''' </summary>
        Private dataField As DataSet
        
        ''' <summary>
        ''' A second DataSet kept apart from Data; its contents come entirely from the server.
        ''' </summary>
        Private errorRecordField As DataSet
        
        ''' <summary>
        ''' Returned as text and not checked anywhere in this class, so callers decide which values
        ''' mean success.
        ''' </summary>
        Private errorCodeField As String
        
        Public Property Count() As String
            Get
                Return Me.countField
            End Get
            Set
                Me.countField = value
            End Set
        End Property
        
        Public Property Data() As DataSet
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property
        
        Public Property ErrorRecord() As DataSet
            Get
                Return Me.errorRecordField
            End Get
            Set
                Me.errorRecordField = value
            End Set
        End Property
        
        Public Property ErrorCode() As String
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Typed args for getClientCountCompleted; getClientListCompletedEventArgs below has the same
    ''' shape.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getClientCountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can create these args. The base constructor keeps exception,
        ''' cancelled and userState, and results holds the reply with the return value at index 0.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Read this only after checking Error and Cancelled, or let the getter below throw.
        ''' </summary>
        Public ReadOnly Property Result() As Client
            Get
                ' Throws first if the call failed or was cancelled: a failure comes wrapped in a
                ' TargetInvocationException, and a cancellation as an InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Client)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same as getClientCountCompletedEventArgs, serving getClientListAsync.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class getClientListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Client
            Get
                Me.RaiseExceptionIfNecessary
                ' Reached only after a successful call, when element 0 holds the Client taken from
                ' the reply.
                Return CType(Me.results(0),Client)
            End Get
        End Property
    End Class
    
End Namespace

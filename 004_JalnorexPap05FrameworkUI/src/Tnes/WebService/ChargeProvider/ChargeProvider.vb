' Calls three remote SOAP operations, getServiceProduct, getChargeList and getContract, which all
' take the same attestation key and product code and answer with a Result holding a DataSet and an
' error code. chargeProvider inherits SoapHttpClientProtocol and offers each operation in three
' shapes. The first is a blocking call through Invoke. The second is a Begin/End pair through
' BeginInvoke and EndInvoke. The third is an event-based call through InvokeAsync, whose
' completion is turned into typed CompletedEventArgs and raised as an event. The Url and
' UseDefaultCredentials properties share one flag, so default credentials switched on for a local
' endpoint are switched off again when the URL moves elsewhere, unless the caller set them.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Tnes.WebService.ChargeProvider
    
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Web.Services.WebServiceBindingAttribute(Name:="chargeProviderSoap", [Namespace]:="http://tempuri.org/chargeprovider/chargeProvider")>  _
   Public Class chargeProvider
      Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
      
      ''' <summary>
      ''' Completion callback for getServiceProductAsync. It is created on first use and reused for
      ''' every later call, and the two fields below do the same for the other operations.
      ''' </summary>
      Private getServiceProductOperationCompleted As System.Threading.SendOrPostCallback
      
      Private getChargeListOperationCompleted As System.Threading.SendOrPostCallback
      
      Private getContractOperationCompleted As System.Threading.SendOrPostCallback
      
      ''' <summary>
      ''' True once the caller has assigned UseDefaultCredentials, or when the starting URL was not
      ''' local. While it is False, the Url setter may turn default credentials off on its own.
      ''' </summary>
      Private useDefaultCredentialsSetExplicitly As Boolean
      
      ''' <summary>
      ''' Starts at the fixed service URL through the shadowed Url setter, so the credential rule
      ''' applies from the outset.
      ''' </summary>
      Public Sub New()
         MyBase.New
         Me.Url = "http://wwwsv1/webservice/chargeprovider/chargeProvider.asmx"
         ' The fixed URL names no port, so Uri reports the http default of 80. That fails the 1024
         ' test, and construction takes the Else branch.
         If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            Me.UseDefaultCredentials = true
            ' Order matters here: the shadowed setter on the line above has just raised the flag.
            ' Clearing it now marks default credentials as switched on by the client rather than
            ' chosen by the caller.
            Me.useDefaultCredentialsSetExplicitly = false
         Else
            ' For a non-local start the flag is raised at once, which stops any later Url change
            ' from touching the credentials.
            Me.useDefaultCredentialsSetExplicitly = true
         End If
      End Sub
      
      ''' <summary>
      ''' Shadows the base Url so every assignment, the constructor's included, passes through the
      ''' credential check below.
      ''' </summary>
      Public Shadows Property Url() As String
         Get
            Return MyBase.Url
         End Get
         Set
            ' Default credentials are dropped only when the old URL is local, the caller never set
            ' them, and the new URL is not local. For example, a move from localhost port 8080 to
            ' another host turns them off, while a move between two local high ports leaves them
            ' on. AndAlso stops early, so the new value is parsed only when the first two tests
            ' pass.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
               ' Writes the base property directly so the flag stays False; the shadowed setter
               ' would record this as the caller's choice.
               MyBase.UseDefaultCredentials = false
            End If
            ' The base URL changes only after the credential decision, because that decision reads
            ' the old value from MyBase.Url.
            MyBase.Url = value
         End Set
      End Property
      
      ''' <summary>
      ''' Any assignment here, even of the current value, counts as the caller's choice and freezes
      ''' the credential setting against later Url changes.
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
      ''' Raised when getServiceProductAsync finishes, whether it succeeded, failed or was
      ''' cancelled. Handlers should read Result only when Error is Nothing and Cancelled is False.
      ''' </summary>
      Public Event getServiceProductCompleted As getServiceProductCompletedEventHandler
      
      Public Event getChargeListCompleted As getChargeListCompletedEventHandler
      
      Public Event getContractCompleted As getContractCompletedEventHandler
      
      ''' <summary>
      ''' The string passed to Invoke, BeginInvoke and InvokeAsync must equal the name of a method
      ''' on this class carrying this attribute. The base class looks up the SOAP action and message
      ''' layout by that name.
      ''' </summary>
      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/chargeprovider/chargeProvider/getServiceProduct", RequestNamespace:="http://tempuri.org/chargeprovider/chargeProvider", ResponseNamespace:="http://tempuri.org/chargeprovider/chargeProvider", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function getServiceProduct(ByVal attestationKey As String, ByVal productCd As String) As Result
         ' Blocks until the response arrives, and a SOAP fault or transport error is thrown from
         ' Invoke. Arguments go out in array order, which must match the parameter order.
         Dim results() As Object = Me.Invoke("getServiceProduct", New Object() {attestationKey, productCd})
         ' Element 0 of the returned array is the operation's deserialized return value.
         Return CType(results(0),Result)
      End Function
      
      ''' <summary>
      ''' Returns at once. The IAsyncResult must later be passed to EndgetServiceProduct to get the
      ''' Result or the call's exception.
      ''' </summary>
      Public Function BegingetServiceProduct(ByVal attestationKey As String, ByVal productCd As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
         Return Me.BeginInvoke("getServiceProduct", New Object() {attestationKey, productCd}, callback, asyncState)
      End Function
      
      ''' <summary>
      ''' Waits if the call is still running, then returns its Result or rethrows its error.
      ''' </summary>
      Public Function EndgetServiceProduct(ByVal asyncResult As System.IAsyncResult) As Result
         Dim results() As Object = Me.EndInvoke(asyncResult)
         Return CType(results(0),Result)
      End Function
      
      Public Overloads Sub getServiceProductAsync(ByVal attestationKey As String, ByVal productCd As String)
         Me.getServiceProductAsync(attestationKey, productCd, Nothing)
      End Sub
      
      ''' <summary>
      ''' userState comes back in the completed event and is what CancelAsync matches on, so calls
      ''' that must be cancelled separately need distinct states.
      ''' </summary>
      Public Overloads Sub getServiceProductAsync(ByVal attestationKey As String, ByVal productCd As String, ByVal userState As Object)
         If (Me.getServiceProductOperationCompleted Is Nothing) Then
            Me.getServiceProductOperationCompleted = AddressOf Me.OngetServiceProductOperationCompleted
         End If
         ' The completion is posted through the synchronization context current when this runs, so
         ' a UI caller receives the event on its own thread.
         Me.InvokeAsync("getServiceProduct", New Object() {attestationKey, productCd}, Me.getServiceProductOperationCompleted, userState)
      End Sub
      
      ''' <summary>
      ''' Runs once per finished call and repackages the base InvokeCompletedEventArgs as the typed
      ''' args for this operation.
      ''' </summary>
      Private Sub OngetServiceProductOperationCompleted(ByVal arg As Object)
         ' Reads the event's delegate field. With no subscribers, nothing is built or raised, and
         ' the call's outcome, error included, is not passed on.
         If (Not (Me.getServiceProductCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getServiceProductCompleted(Me, New getServiceProductCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub
      
      ''' <summary>
      ''' Same inputs and call pattern as getServiceProduct; only the operation name, and so the
      ''' server action, differs.
      ''' </summary>
      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/chargeprovider/chargeProvider/getChargeList", RequestNamespace:="http://tempuri.org/chargeprovider/chargeProvider", ResponseNamespace:="http://tempuri.org/chargeprovider/chargeProvider", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function getChargeList(ByVal attestationKey As String, ByVal productCd As String) As Result
         Dim results() As Object = Me.Invoke("getChargeList", New Object() {attestationKey, productCd})
         Return CType(results(0),Result)
      End Function
      
      Public Function BegingetChargeList(ByVal attestationKey As String, ByVal productCd As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
         Return Me.BeginInvoke("getChargeList", New Object() {attestationKey, productCd}, callback, asyncState)
      End Function
      
      Public Function EndgetChargeList(ByVal asyncResult As System.IAsyncResult) As Result
         Dim results() As Object = Me.EndInvoke(asyncResult)
         Return CType(results(0),Result)
      End Function
      
      Public Overloads Sub getChargeListAsync(ByVal attestationKey As String, ByVal productCd As String)
         Me.getChargeListAsync(attestationKey, productCd, Nothing)
      End Sub
      
      Public Overloads Sub getChargeListAsync(ByVal attestationKey As String, ByVal productCd As String, ByVal userState As Object)
         If (Me.getChargeListOperationCompleted Is Nothing) Then
            Me.getChargeListOperationCompleted = AddressOf Me.OngetChargeListOperationCompleted
         End If
         Me.InvokeAsync("getChargeList", New Object() {attestationKey, productCd}, Me.getChargeListOperationCompleted, userState)
      End Sub
      
      Private Sub OngetChargeListOperationCompleted(ByVal arg As Object)
         If (Not (Me.getChargeListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getChargeListCompleted(Me, New getChargeListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub
      
      ''' <summary>
      ''' Third operation with the same inputs and Result reply as the two above.
      ''' </summary>
      <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/chargeprovider/chargeProvider/getContract", RequestNamespace:="http://tempuri.org/chargeprovider/chargeProvider", ResponseNamespace:="http://tempuri.org/chargeprovider/chargeProvider", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
      Public Function getContract(ByVal attestationKey As String, ByVal productCd As String) As Result
         Dim results() As Object = Me.Invoke("getContract", New Object() {attestationKey, productCd})
         Return CType(results(0),Result)
      End Function
      
      Public Function BegingetContract(ByVal attestationKey As String, ByVal productCd As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
         Return Me.BeginInvoke("getContract", New Object() {attestationKey, productCd}, callback, asyncState)
      End Function
      
      Public Function EndgetContract(ByVal asyncResult As System.IAsyncResult) As Result
         Dim results() As Object = Me.EndInvoke(asyncResult)
         Return CType(results(0),Result)
      End Function
      
      Public Overloads Sub getContractAsync(ByVal attestationKey As String, ByVal productCd As String)
         Me.getContractAsync(attestationKey, productCd, Nothing)
      End Sub
      
      Public Overloads Sub getContractAsync(ByVal attestationKey As String, ByVal productCd As String, ByVal userState As Object)
         If (Me.getContractOperationCompleted Is Nothing) Then
            Me.getContractOperationCompleted = AddressOf Me.OngetContractOperationCompleted
         End If
         Me.InvokeAsync("getContract", New Object() {attestationKey, productCd}, Me.getContractOperationCompleted, userState)
      End Sub
      
      Private Sub OngetContractOperationCompleted(ByVal arg As Object)
         If (Not (Me.getContractCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent getContractCompleted(Me, New getContractCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
         End If
      End Sub
      
      ''' <summary>
      ''' Cancels the pending Async call started with this userState, whichever operation it was;
      ''' that call's completion then reports Cancelled.
      ''' </summary>
      Public Shadows Sub CancelAsync(ByVal userState As Object)
         MyBase.CancelAsync(userState)
      End Sub
      
      ''' <summary>
      ''' A URL counts as local only when its host is localhost, in any letter case, and its port is
      ''' 1024 or higher.
      ''' </summary>
      Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
         ' A missing URL counts as not local, so the Uri constructor is not called with it.
         If ((url Is Nothing)  _
                  OrElse (url Is String.Empty)) Then
            Return false
         End If
         ' An absolute URL is required here, because a relative or malformed one makes the Uri
         ' constructor throw. When that happens inside the Url setter, the base URL is left
         ' unchanged.
         Dim wsUri As System.Uri = New System.Uri(url)
         ' For example, localhost on port 8080 gives True. Localhost with no port reports 80 for
         ' http and so gives False, as does any other host on any port.
         If ((wsUri.Port >= 1024)  _
                  AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
         End If
         Return false
      End Function
   End Class
   
   ''' <summary>
   ''' Reply type shared by all three operations and filled by XML deserialization of the response.
   ''' Each property needs a public getter and setter for the serializer.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18060"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/chargeprovider/chargeProvider")>  _
   Public Class Result
      
      ''' <summary>
      ''' Holds the DataSet from the reply; it stays Nothing if the response carries no such
      ''' element.
      ''' </summary>
      Private memberChargeField As DataSet
      
      ''' <summary>
      ''' Text code from the server that this client never inspects, so callers decide what its
      ''' values mean.
      ''' </summary>
      Private errorCodeField As String
      
      Public Property MemberCharge() As DataSet
         Get
            Return Me.memberChargeField
         End Get
         Set
            Me.memberChargeField = value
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
   ''' Typed completion args for getServiceProductAsync; the next two classes have the same shape
   ''' for the other operations.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Public Class getServiceProductCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs
      
      Private results() As Object
      
      ''' <summary>
      ''' Friend, so only this assembly creates these args. The base constructor keeps exception,
      ''' cancelled and userState, and results keeps the reply array with the return value at index
      ''' 0.
      ''' </summary>
      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub
      
      Public ReadOnly Property Result() As Result
         Get
            ' Throws a TargetInvocationException wrapping Error if the call failed, or an
            ' InvalidOperationException if it was cancelled, before the array is touched.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Result)
         End Get
      End Property
   End Class
   
   ''' <summary>
   ''' Same as above, serving getChargeListAsync; Result throws on failure or cancellation in the
   ''' same way.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Public Class getChargeListCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs
      
      Private results() As Object
      
      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub
      
      Public ReadOnly Property Result() As Result
         Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Result)
         End Get
      End Property
   End Class
   
   ''' <summary>
   ''' Same as above, serving getContractAsync.
   ''' </summary>
   <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code")>  _
   Public Class getContractCompletedEventArgs
      Inherits System.ComponentModel.AsyncCompletedEventArgs
      
      Private results() As Object
      
      Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
         MyBase.New(exception, cancelled, userState)
         Me.results = results
      End Sub
      
      Public ReadOnly Property Result() As Result
         Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Result)
         End Get
      End Property
   End Class
End Namespace

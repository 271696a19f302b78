' Acts as the client-side proxy for a remote SOAP service that handles sign-in, update checks,
' news and download bookkeeping. Each remote operation is offered three ways: a blocking call, a
' Begin/End pair, and an event-based Async call whose result arrives through a matching Completed
' event. Every call style passes its arguments as an object array to the base protocol class,
' which serializes them into a wrapped, literal SOAP request and returns an object array whose
' first element is cast to the declared return type. The endpoint URL is read from application
' settings at construction. The Url and UseDefaultCredentials properties share a flag, so default
' credentials that were switched on automatically for a localhost endpoint are switched off again
' when the URL moves elsewhere.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SmartUpdate
    
    ''' <summary>
    ''' The binding name ties this class to the SoapDocumentMethod attributes below, and the base
    ''' class reads them by reflection on each call. DebuggerStepThrough makes the debugger step
    ''' over these members instead of into them. DesignerCategory "code" makes design tools open the
    ''' file as code rather than as a component surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="DownloadManagerSoap", [Namespace]:="http://tempuri.org/")>  _
    Public Class DownloadManager
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these callback fields is empty until the first Async call of its operation,
        ''' which stores a delegate to the matching private handler and reuses it for later calls
        ''' instead of allocating a new one.
        ''' </summary>
        Private IsConnectOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LoginOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LogoutOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ChangePasswordOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SuccessDownloadOperationCompleted As System.Threading.SendOrPostCallback
        
        Private SetDownloadLogOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWindowContextOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetWindowContextCloudOperationCompleted As System.Threading.SendOrPostCallback
        
        Private HasUpdateOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetNewsInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetNewsInfoCloudOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetDownloadInfoOperationCompleted As System.Threading.SendOrPostCallback
        
        Private getMaxByteOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has assigned UseDefaultCredentials, or when the constructor found a
        ''' non-local endpoint. While it is False, the Url setter may reset default credentials on
        ''' its own; once it is True, the caller's choice is never overridden.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The constructor sets the endpoint and decides whether default Windows credentials should
        ''' accompany requests. That choice is made only for a localhost endpoint on a high port, as
        ''' judged by IsLocalFileSystemWebService.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' The assignment goes through the shadowed Url setter. That setter tests the base URL
            ' held before the assignment; when that URL is still unset, the helper returns False
            ' for it, so no credential change happens here.
            Me.Url = My.MySettings.Default.Framework_UI_SmartUpdate_DownloadManager
            ' For a local test endpoint, default credentials are turned on automatically. Any
            ' other endpoint sends requests without them unless a caller opts in.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' This assignment runs the shadowed setter, which sets the explicit flag to True
                ' as a side effect. The next line must therefore come after it, to mark the choice
                ' as automatic. If the two lines were swapped, a later Url change would no longer
                ' switch the credentials off.
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as an explicit choice from the start. The Url setter
                ' will therefore never clear default credentials that a caller turns on later.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that moving from a local endpoint to a remote one can undo the
        ''' credential setting that the constructor applied automatically.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, the credentials were
                ' set automatically rather than by a caller, and the new URL is not local. For
                ' example, a proxy built for localhost on port 8080 starts with default
                ' credentials on and the flag False. Assigning a remote host name then clears the
                ' credentials before the URL changes. If a caller had assigned
                ' UseDefaultCredentials in between, the flag would be True and the credentials
                ' would stay as set.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This clears the credentials on the base property directly. Going through the
                    ' shadowed setter would flip the explicit flag to True as a side effect.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new URL is stored only after the credential decision, because that decision
                ' has to compare the old URL with the new one.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Any assignment through this property, even one that repeats the current value, marks the
        ''' credential choice as explicit. From then on, the Url setter leaves it alone.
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
        ''' Each Completed event is raised only for calls started with the matching Async method,
        ''' not for the blocking or Begin/End styles. Handlers receive the results, any error, the
        ''' cancellation state and the caller's userState.
        ''' </summary>
        Public Event IsConnectCompleted As IsConnectCompletedEventHandler
        
        Public Event LoginCompleted As LoginCompletedEventHandler
        
        Public Event LogoutCompleted As LogoutCompletedEventHandler
        
        Public Event ChangePasswordCompleted As ChangePasswordCompletedEventHandler
        
        Public Event SuccessDownloadCompleted As SuccessDownloadCompletedEventHandler
        
        Public Event SetDownloadLogCompleted As SetDownloadLogCompletedEventHandler
        
        Public Event GetWindowContextCompleted As GetWindowContextCompletedEventHandler
        
        Public Event GetWindowContextCloudCompleted As GetWindowContextCloudCompletedEventHandler
        
        Public Event HasUpdateCompleted As HasUpdateCompletedEventHandler
        
        Public Event GetNewsInfoCompleted As GetNewsInfoCompletedEventHandler
        
        Public Event GetNewsInfoCloudCompleted As GetNewsInfoCloudCompletedEventHandler
        
        Public Event GetDownloadInfoCompleted As GetDownloadInfoCompletedEventHandler
        
        Public Event getMaxByteCompleted As getMaxByteCompletedEventHandler
        
        ''' <summary>
        ''' The attribute carries the SOAP action and namespaces and selects literal, wrapped
        ''' encoding. Under that encoding the request is an element named after the method, and each
        ''' parameter name becomes a child element name. Renaming a parameter, or changing its case,
        ''' therefore changes what the service receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/IsConnect", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IsConnect(ByVal Context As ContextData) As ResultData
            ' Invoke finds this method's attribute metadata by the name given, sends the request
            ' and blocks until the reply arrives. The return value is at index zero. A SOAP fault
            ' from the service surfaces here as an exception instead of as a result.
            Dim results() As Object = Me.Invoke("IsConnect", New Object() {Context})
            Return CType(results(0),ResultData)
        End Function
        
        ''' <summary>
        ''' Starts the same request without blocking. The returned IAsyncResult must later be handed
        ''' to EndIsConnect to collect the result or the error.
        ''' </summary>
        Public Function BeginIsConnect(ByVal Context As ContextData, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("IsConnect", New Object() {Context}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke waits if the call has not finished. It rethrows any failure from the request,
        ''' so errors of a Begin call show up here and not in BeginIsConnect.
        ''' </summary>
        Public Function EndIsConnect(ByVal asyncResult As System.IAsyncResult) As ResultData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultData)
        End Function
        
        ''' <summary>
        ''' Convenience overload with no userState. A caller that needs CancelAsync, or needs to
        ''' tell overlapping calls apart in the Completed handler, should use the overload that
        ''' takes a userState.
        ''' </summary>
        Public Overloads Sub IsConnectAsync(ByVal Context As ContextData)
            Me.IsConnectAsync(Context, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState object is returned untouched in the Completed event arguments and is the
        ''' key that CancelAsync uses to find this call.
        ''' </summary>
        Public Overloads Sub IsConnectAsync(ByVal Context As ContextData, ByVal userState As Object)
            ' The handler delegate is created lazily and cached in its field, so repeated calls
            ' share one delegate.
            If (Me.IsConnectOperationCompleted Is Nothing) Then
                Me.IsConnectOperationCompleted = AddressOf Me.OnIsConnectOperationCompleted
            End If
            ' InvokeAsync sends the request in the background and later calls the cached handler
            ' through the synchronization context captured when the call started. A call made from
            ' a UI thread is therefore completed back on that thread.
            Me.InvokeAsync("IsConnect", New Object() {Context}, Me.IsConnectOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base class's InvokeCompletedEventArgs as a plain Object and turns it into
        ''' the typed event for this operation.
        ''' </summary>
        Private Sub OnIsConnectOperationCompleted(ByVal arg As Object)
            ' IsConnectCompletedEvent is the hidden delegate field Visual Basic creates for the
            ' IsConnectCompleted event. When no handler is attached, the result is simply dropped.
            If (Not (Me.IsConnectCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw result array, the error, the cancelled flag and the userState are passed
                ' on unchanged. A handler should therefore check the error and the cancellation
                ' before relying on the result.
                RaiseEvent IsConnectCompleted(Me, New IsConnectCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a context and receives a ContextData back rather than a ResultData. Callers use
        ''' the returned object, not the one they passed in, to see the server's view of the
        ''' session.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Login", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login(ByVal Context As ContextData) As ContextData
            ' The result array holds the returned context at index zero. The argument the caller
            ' passed is not updated in place by this call.
            Dim results() As Object = Me.Invoke("Login", New Object() {Context})
            Return CType(results(0),ContextData)
        End Function
        
        Public Function BeginLogin(ByVal Context As ContextData, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Login", New Object() {Context}, callback, asyncState)
        End Function
        
        Public Function EndLogin(ByVal asyncResult As System.IAsyncResult) As ContextData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ContextData)
        End Function
        
        Public Overloads Sub LoginAsync(ByVal Context As ContextData)
            Me.LoginAsync(Context, Nothing)
        End Sub
        
        Public Overloads Sub LoginAsync(ByVal Context As ContextData, ByVal userState As Object)
            If (Me.LoginOperationCompleted Is Nothing) Then
                Me.LoginOperationCompleted = AddressOf Me.OnLoginOperationCompleted
            End If
            Me.InvokeAsync("Login", New Object() {Context}, Me.LoginOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoginOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoginCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoginCompleted(Me, New LoginCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same wrapped, literal shape as Login, but the reply is a ResultData status rather than a
        ''' new context.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Logout", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Logout(ByVal Context As ContextData) As ResultData
            Dim results() As Object = Me.Invoke("Logout", New Object() {Context})
            Return CType(results(0),ResultData)
        End Function
        
        Public Function BeginLogout(ByVal Context As ContextData, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Logout", New Object() {Context}, callback, asyncState)
        End Function
        
        Public Function EndLogout(ByVal asyncResult As System.IAsyncResult) As ResultData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultData)
        End Function
        
        Public Overloads Sub LogoutAsync(ByVal Context As ContextData)
            Me.LogoutAsync(Context, Nothing)
        End Sub
        
        Public Overloads Sub LogoutAsync(ByVal Context As ContextData, ByVal userState As Object)
            If (Me.LogoutOperationCompleted Is Nothing) Then
                Me.LogoutOperationCompleted = AddressOf Me.OnLogoutOperationCompleted
            End If
            Me.InvokeAsync("Logout", New Object() {Context}, Me.LogoutOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogoutOperationCompleted(ByVal arg As Object)
            If (Not (Me.LogoutCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogoutCompleted(Me, New LogoutCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The request carries four child elements in this order: the context, the login ID, the
        ''' current password and the new password. The service matches them by element name, so the
        ''' parameter names here must keep matching the service's names.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ChangePassword", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ChangePassword(ByVal Context As ContextData, ByVal loginID As String, ByVal Password As String, ByVal AfterPassword As String) As ResultData
            ' The passwords travel as plain string elements in the SOAP body. Any protection
            ' depends on the scheme of the configured URL.
            Dim results() As Object = Me.Invoke("ChangePassword", New Object() {Context, loginID, Password, AfterPassword})
            Return CType(results(0),ResultData)
        End Function
        
        ''' <summary>
        ''' Begin counterpart of ChangePassword. The same four values go into the argument array in
        ''' the same order as in the blocking call.
        ''' </summary>
        Public Function BeginChangePassword(ByVal Context As ContextData, ByVal loginID As String, ByVal Password As String, ByVal AfterPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ChangePassword", New Object() {Context, loginID, Password, AfterPassword}, callback, asyncState)
        End Function
        
        Public Function EndChangePassword(ByVal asyncResult As System.IAsyncResult) As ResultData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultData)
        End Function
        
        Public Overloads Sub ChangePasswordAsync(ByVal Context As ContextData, ByVal loginID As String, ByVal Password As String, ByVal AfterPassword As String)
            Me.ChangePasswordAsync(Context, loginID, Password, AfterPassword, Nothing)
        End Sub
        
        ''' <summary>
        ''' The argument array must list the same four values in the same order as the blocking
        ''' call, because the base class maps array positions to the method's parameters.
        ''' </summary>
        Public Overloads Sub ChangePasswordAsync(ByVal Context As ContextData, ByVal loginID As String, ByVal Password As String, ByVal AfterPassword As String, ByVal userState As Object)
            If (Me.ChangePasswordOperationCompleted Is Nothing) Then
                Me.ChangePasswordOperationCompleted = AddressOf Me.OnChangePasswordOperationCompleted
            End If
            Me.InvokeAsync("ChangePassword", New Object() {Context, loginID, Password, AfterPassword}, Me.ChangePasswordOperationCompleted, userState)
        End Sub
        
        Private Sub OnChangePasswordOperationCompleted(ByVal arg As Object)
            If (Not (Me.ChangePasswordCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ChangePasswordCompleted(Me, New ChangePasswordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The DataSet argument is serialized by the XML serializer together with its schema. Large
        ''' tables make the request large. A DataSet whose tables do not match what the service
        ''' expects is not caught here and only shows up as a service-side error or fault.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SuccessDownload", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SuccessDownload(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ePAPInfo As System.Data.DataSet) As ResultData
            ' The download ID and the DataSet are sent after the context, in declaration order.
            Dim results() As Object = Me.Invoke("SuccessDownload", New Object() {Context, DownloadID, ePAPInfo})
            Return CType(results(0),ResultData)
        End Function
        
        Public Function BeginSuccessDownload(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ePAPInfo As System.Data.DataSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SuccessDownload", New Object() {Context, DownloadID, ePAPInfo}, callback, asyncState)
        End Function
        
        Public Function EndSuccessDownload(ByVal asyncResult As System.IAsyncResult) As ResultData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultData)
        End Function
        
        Public Overloads Sub SuccessDownloadAsync(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ePAPInfo As System.Data.DataSet)
            Me.SuccessDownloadAsync(Context, DownloadID, ePAPInfo, Nothing)
        End Sub
        
        Public Overloads Sub SuccessDownloadAsync(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ePAPInfo As System.Data.DataSet, ByVal userState As Object)
            If (Me.SuccessDownloadOperationCompleted Is Nothing) Then
                Me.SuccessDownloadOperationCompleted = AddressOf Me.OnSuccessDownloadOperationCompleted
            End If
            Me.InvokeAsync("SuccessDownload", New Object() {Context, DownloadID, ePAPInfo}, Me.SuccessDownloadOperationCompleted, userState)
        End Sub
        
        Private Sub OnSuccessDownloadOperationCompleted(ByVal arg As Object)
            If (Not (Me.SuccessDownloadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SuccessDownloadCompleted(Me, New SuccessDownloadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends five string values after the context. All of them travel as text, so the format of
        ''' codes such as ShohinCD and ShoriKbn is set by the service, not checked here.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SetDownloadLog", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SetDownloadLog(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ModuleID As String, ByVal ShohinCD As String, ByVal ShoriKbn As String) As ResultData
            ' The array order matches the parameter order exactly. Reordering either one without
            ' the other would send values under the wrong element names.
            Dim results() As Object = Me.Invoke("SetDownloadLog", New Object() {Context, DownloadID, ModuleID, ShohinCD, ShoriKbn})
            Return CType(results(0),ResultData)
        End Function
        
        Public Function BeginSetDownloadLog(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ModuleID As String, ByVal ShohinCD As String, ByVal ShoriKbn As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SetDownloadLog", New Object() {Context, DownloadID, ModuleID, ShohinCD, ShoriKbn}, callback, asyncState)
        End Function
        
        Public Function EndSetDownloadLog(ByVal asyncResult As System.IAsyncResult) As ResultData
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultData)
        End Function
        
        Public Overloads Sub SetDownloadLogAsync(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ModuleID As String, ByVal ShohinCD As String, ByVal ShoriKbn As String)
            Me.SetDownloadLogAsync(Context, DownloadID, ModuleID, ShohinCD, ShoriKbn, Nothing)
        End Sub
        
        Public Overloads Sub SetDownloadLogAsync(ByVal Context As ContextData, ByVal DownloadID As String, ByVal ModuleID As String, ByVal ShohinCD As String, ByVal ShoriKbn As String, ByVal userState As Object)
            If (Me.SetDownloadLogOperationCompleted Is Nothing) Then
                Me.SetDownloadLogOperationCompleted = AddressOf Me.OnSetDownloadLogOperationCompleted
            End If
            Me.InvokeAsync("SetDownloadLog", New Object() {Context, DownloadID, ModuleID, ShohinCD, ShoriKbn}, Me.SetDownloadLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetDownloadLogOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetDownloadLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SetDownloadLogCompleted(Me, New SetDownloadLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Returns a ResultDataSet rather than a ResultData, so the reply carries table data
        ''' together with its status.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWindowContext", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWindowContext(ByVal Context As ContextData) As ResultDataSet
            Dim results() As Object = Me.Invoke("GetWindowContext", New Object() {Context})
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Function BeginGetWindowContext(ByVal Context As ContextData, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetWindowContext", New Object() {Context}, callback, asyncState)
        End Function
        
        Public Function EndGetWindowContext(ByVal asyncResult As System.IAsyncResult) As ResultDataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Overloads Sub GetWindowContextAsync(ByVal Context As ContextData)
            Me.GetWindowContextAsync(Context, Nothing)
        End Sub
        
        Public Overloads Sub GetWindowContextAsync(ByVal Context As ContextData, ByVal userState As Object)
            If (Me.GetWindowContextOperationCompleted Is Nothing) Then
                Me.GetWindowContextOperationCompleted = AddressOf Me.OnGetWindowContextOperationCompleted
            End If
            Me.InvokeAsync("GetWindowContext", New Object() {Context}, Me.GetWindowContextOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWindowContextOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWindowContextCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWindowContextCompleted(Me, New GetWindowContextCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Variant of GetWindowContext that also sends groupKbn. It is a separate remote operation
        ''' with its own SOAP action, not an overload, so both names must exist on the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetWindowContextCloud", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWindowContextCloud(ByVal Context As ContextData, ByVal groupKbn As String) As ResultDataSet
            ' groupKbn is sent as the second element after the context and is passed through
            ' unchanged.
            Dim results() As Object = Me.Invoke("GetWindowContextCloud", New Object() {Context, groupKbn})
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Function BeginGetWindowContextCloud(ByVal Context As ContextData, ByVal groupKbn As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetWindowContextCloud", New Object() {Context, groupKbn}, callback, asyncState)
        End Function
        
        Public Function EndGetWindowContextCloud(ByVal asyncResult As System.IAsyncResult) As ResultDataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Overloads Sub GetWindowContextCloudAsync(ByVal Context As ContextData, ByVal groupKbn As String)
            Me.GetWindowContextCloudAsync(Context, groupKbn, Nothing)
        End Sub
        
        Public Overloads Sub GetWindowContextCloudAsync(ByVal Context As ContextData, ByVal groupKbn As String, ByVal userState As Object)
            If (Me.GetWindowContextCloudOperationCompleted Is Nothing) Then
                Me.GetWindowContextCloudOperationCompleted = AddressOf Me.OnGetWindowContextCloudOperationCompleted
            End If
            Me.InvokeAsync("GetWindowContextCloud", New Object() {Context, groupKbn}, Me.GetWindowContextCloudOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWindowContextCloudOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWindowContextCloudCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetWindowContextCloudCompleted(Me, New GetWindowContextCloudCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The client's version string is sent as is. Any comparison with the available version
        ''' takes place on the service, and this method only returns its ResultDataSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/HasUpdate", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HasUpdate(ByVal Context As ContextData, ByVal Version As String) As ResultDataSet
            Dim results() As Object = Me.Invoke("HasUpdate", New Object() {Context, Version})
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Function BeginHasUpdate(ByVal Context As ContextData, ByVal Version As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HasUpdate", New Object() {Context, Version}, callback, asyncState)
        End Function
        
        Public Function EndHasUpdate(ByVal asyncResult As System.IAsyncResult) As ResultDataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Overloads Sub HasUpdateAsync(ByVal Context As ContextData, ByVal Version As String)
            Me.HasUpdateAsync(Context, Version, Nothing)
        End Sub
        
        Public Overloads Sub HasUpdateAsync(ByVal Context As ContextData, ByVal Version As String, ByVal userState As Object)
            If (Me.HasUpdateOperationCompleted Is Nothing) Then
                Me.HasUpdateOperationCompleted = AddressOf Me.OnHasUpdateOperationCompleted
            End If
            Me.InvokeAsync("HasUpdate", New Object() {Context, Version}, Me.HasUpdateOperationCompleted, userState)
        End Sub
        
        Private Sub OnHasUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.HasUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HasUpdateCompleted(Me, New HasUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' count is sent as a string, not a number, so the service does the parsing. TsuchiFlg goes
        ''' out as an XML boolean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNewsInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNewsInfo(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal TsuchiFlg As Boolean) As ResultDataSet
            ' The four values are sent in declaration order: context, DataSet, count and flag.
            Dim results() As Object = Me.Invoke("GetNewsInfo", New Object() {Context, ePAPInfo, count, TsuchiFlg})
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Function BeginGetNewsInfo(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal TsuchiFlg As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetNewsInfo", New Object() {Context, ePAPInfo, count, TsuchiFlg}, callback, asyncState)
        End Function
        
        Public Function EndGetNewsInfo(ByVal asyncResult As System.IAsyncResult) As ResultDataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Overloads Sub GetNewsInfoAsync(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal TsuchiFlg As Boolean)
            Me.GetNewsInfoAsync(Context, ePAPInfo, count, TsuchiFlg, Nothing)
        End Sub
        
        Public Overloads Sub GetNewsInfoAsync(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal TsuchiFlg As Boolean, ByVal userState As Object)
            If (Me.GetNewsInfoOperationCompleted Is Nothing) Then
                Me.GetNewsInfoOperationCompleted = AddressOf Me.OnGetNewsInfoOperationCompleted
            End If
            Me.InvokeAsync("GetNewsInfo", New Object() {Context, ePAPInfo, count, TsuchiFlg}, Me.GetNewsInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNewsInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetNewsInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetNewsInfoCompleted(Me, New GetNewsInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Unlike the other operations, the parameter here is spelled context in lower case. In
        ''' wrapped, literal encoding that spelling becomes the element name, and XML names are
        ''' case-sensitive. It must keep matching the service's own parameter name. The reply type
        ''' is ResultDataSetCloud.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNewsInfoCloud", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNewsInfoCloud(ByVal context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal tsuchiFlg As Boolean, ByVal groupKbn As String, ByVal isUseNotice As Boolean, ByVal isKomonsakiUser As Boolean) As ResultDataSetCloud
            ' Seven values are sent in declaration order. The three Boolean values are serialized
            ' as XML booleans, and the strings are passed unchanged.
            Dim results() As Object = Me.Invoke("GetNewsInfoCloud", New Object() {context, ePAPInfo, count, tsuchiFlg, groupKbn, isUseNotice, isKomonsakiUser})
            Return CType(results(0),ResultDataSetCloud)
        End Function
        
        ''' <summary>
        ''' Begin counterpart of GetNewsInfoCloud. It passes the same seven values in the same
        ''' order, plus the callback and the caller's state.
        ''' </summary>
        Public Function BeginGetNewsInfoCloud(ByVal context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal tsuchiFlg As Boolean, ByVal groupKbn As String, ByVal isUseNotice As Boolean, ByVal isKomonsakiUser As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetNewsInfoCloud", New Object() {context, ePAPInfo, count, tsuchiFlg, groupKbn, isUseNotice, isKomonsakiUser}, callback, asyncState)
        End Function
        
        Public Function EndGetNewsInfoCloud(ByVal asyncResult As System.IAsyncResult) As ResultDataSetCloud
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultDataSetCloud)
        End Function
        
        Public Overloads Sub GetNewsInfoCloudAsync(ByVal context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal tsuchiFlg As Boolean, ByVal groupKbn As String, ByVal isUseNotice As Boolean, ByVal isKomonsakiUser As Boolean)
            Me.GetNewsInfoCloudAsync(context, ePAPInfo, count, tsuchiFlg, groupKbn, isUseNotice, isKomonsakiUser, Nothing)
        End Sub
        
        ''' <summary>
        ''' The same seven values in the same order as the blocking call, followed by the userState
        ''' that CancelAsync and the Completed handler use to identify this call.
        ''' </summary>
        Public Overloads Sub GetNewsInfoCloudAsync(ByVal context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal count As String, ByVal tsuchiFlg As Boolean, ByVal groupKbn As String, ByVal isUseNotice As Boolean, ByVal isKomonsakiUser As Boolean, ByVal userState As Object)
            If (Me.GetNewsInfoCloudOperationCompleted Is Nothing) Then
                Me.GetNewsInfoCloudOperationCompleted = AddressOf Me.OnGetNewsInfoCloudOperationCompleted
            End If
            Me.InvokeAsync("GetNewsInfoCloud", New Object() {context, ePAPInfo, count, tsuchiFlg, groupKbn, isUseNotice, isKomonsakiUser}, Me.GetNewsInfoCloudOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNewsInfoCloudOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetNewsInfoCloudCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetNewsInfoCloudCompleted(Me, New GetNewsInfoCloudCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a DataSet and a flag after the context and returns a ResultDataSet. The shape is
        ''' the same as GetNewsInfo but without the count.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetDownloadInfo", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDownloadInfo(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal TsuchiFlg As Boolean) As ResultDataSet
            Dim results() As Object = Me.Invoke("GetDownloadInfo", New Object() {Context, ePAPInfo, TsuchiFlg})
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Function BeginGetDownloadInfo(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal TsuchiFlg As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetDownloadInfo", New Object() {Context, ePAPInfo, TsuchiFlg}, callback, asyncState)
        End Function
        
        Public Function EndGetDownloadInfo(ByVal asyncResult As System.IAsyncResult) As ResultDataSet
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ResultDataSet)
        End Function
        
        Public Overloads Sub GetDownloadInfoAsync(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal TsuchiFlg As Boolean)
            Me.GetDownloadInfoAsync(Context, ePAPInfo, TsuchiFlg, Nothing)
        End Sub
        
        Public Overloads Sub GetDownloadInfoAsync(ByVal Context As ContextData, ByVal ePAPInfo As System.Data.DataSet, ByVal TsuchiFlg As Boolean, ByVal userState As Object)
            If (Me.GetDownloadInfoOperationCompleted Is Nothing) Then
                Me.GetDownloadInfoOperationCompleted = AddressOf Me.OnGetDownloadInfoOperationCompleted
            End If
            Me.InvokeAsync("GetDownloadInfo", New Object() {Context, ePAPInfo, TsuchiFlg}, Me.GetDownloadInfoOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDownloadInfoOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDownloadInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetDownloadInfoCompleted(Me, New GetDownloadInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The url parameter is only data sent to the service. It has no effect on where this
        ''' request goes, which is still the proxy's own Url property. The reply is a 64-bit
        ''' integer.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/getMaxByte", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function getMaxByte(ByVal url As String) As Long
            Dim results() As Object = Me.Invoke("getMaxByte", New Object() {url})
            ' The boxed value at index zero is unboxed to Long. The value comes from the service's
            ' response, not from inspecting the URL locally.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' The names of this operation's Begin, End and Async members keep the lower-case "get" of
        ''' the remote method name.
        ''' </summary>
        Public Function BegingetMaxByte(ByVal url As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("getMaxByte", New Object() {url}, callback, asyncState)
        End Function
        
        Public Function EndgetMaxByte(ByVal asyncResult As System.IAsyncResult) As Long
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Long)
        End Function
        
        Public Overloads Sub getMaxByteAsync(ByVal url As String)
            Me.getMaxByteAsync(url, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses the same lazy delegate caching as the other Async methods. The url argument goes
        ''' into the request body only.
        ''' </summary>
        Public Overloads Sub getMaxByteAsync(ByVal url As String, ByVal userState As Object)
            If (Me.getMaxByteOperationCompleted Is Nothing) Then
                Me.getMaxByteOperationCompleted = AddressOf Me.OngetMaxByteOperationCompleted
            End If
            Me.InvokeAsync("getMaxByte", New Object() {url}, Me.getMaxByteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises getMaxByteCompleted only when a handler is attached. The hidden field
        ''' getMaxByteCompletedEvent is what the subscriber check reads.
        ''' </summary>
        Private Sub OngetMaxByteOperationCompleted(ByVal arg As Object)
            If (Not (Me.getMaxByteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent getMaxByteCompleted(Me, New getMaxByteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes the request to the base class, which stops the pending Async call registered
        ''' under this userState. That call's Completed event then reports Cancelled as True.
        ''' Blocking calls and Begin/End calls are not affected.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Returns True only when the URL's host is the literal text localhost, in any letter case,
        ''' and its port is 1024 or higher. For example, localhost on port 8080 gives True,
        ''' localhost on the default HTTP port 80 gives False, and a numeric loopback address gives
        ''' False because only the host text is compared.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' An unset URL counts as not local. This lets the Url setter run safely before any
            ' endpoint has been assigned.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for a relative or malformed string.
            ' That exception would surface from the constructor or from assigning the Url
            ' property.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must pass. The port test prevents a localhost address on a standard low
            ' port from turning on default credentials automatically.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

' Wraps a remote SOAP web service in a proxy class derived from SoapHttpClientProtocol, so the UI
' layer can call each remote operation as a blocking call, as a Begin/End pair, or as an
' event-based Async call. All three styles pass the same operation name and argument array to the
' base class, and the base class serializes them into a request and deserializes the reply. On the
' event path, the Async method calls InvokeAsync with a completion delegate that is created once
' and cached in a field. That delegate's handler then wraps the base result in a typed event
' argument and raises the matching Completed event. The endpoint address comes from application
' settings. The Url and UseDefaultCredentials properties share one flag, so default credentials
' switched on for a local endpoint are switched off again when the address moves elsewhere, unless
' a caller chose the credentials setting.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace HirobaWebService
    
    ''' <summary>
    ''' The binding attribute names the SOAP binding whose operations this class calls. XmlInclude
    ''' registers ResponseBase with the XmlSerializer so replies typed as that base can be read
    ''' back. DebuggerStepThrough makes the debugger step over these members, so a breakpoint inside
    ''' them is needed to stop here. DesignerCategory("code") keeps the designer from opening the
    ''' class as a component surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="OazukariWebServiceSoap", [Namespace]:="http://tempuri.org/oazukariwebservice"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ResponseBase))>  _
    Public Class OazukariWebService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Holds the cached completion delegate for the Login_L operation. It stays Nothing until
        ''' the first Login_LAsync call creates it, and later calls reuse that one delegate instead
        ''' of allocating a new one each time.
        ''' </summary>
        Private Login_LOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Holds the cached completion delegate for GetUsedSpace_L, following the same lazy
        ''' pattern: Nothing until the first GetUsedSpace_LAsync call, then reused.
        ''' </summary>
        Private GetUsedSpace_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFolderList_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFileList_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Register_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Restore_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteFile_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteFileFTP_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetInformation_LOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The _V2_ operations keep their own completion delegate fields, separate from the first
        ''' group. A V2 Async call therefore never routes its completion through a first-group
        ''' handler, even where both groups return the same type.
        ''' </summary>
        Private Login_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetUsedSpace_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFolderList_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetFileList_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Register_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private Restore_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteFile_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private DeleteFileFTP_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetCustomer_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CheckFileForPublishUrl_V2_LOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether UseDefaultCredentials should be treated as a caller's deliberate choice.
        ''' When it is False, the Url setter may turn default credentials off when the address
        ''' leaves the local machine. When it is True, the setter leaves the credentials setting
        ''' alone.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' Builds the proxy against the address stored in application settings. It then decides
        ''' whether default Windows credentials start on, based on whether that address is a local
        ''' development endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowed setter below. At this point MyBase.Url
            ' has not been set yet, so IsLocalFileSystemWebService sees Nothing and returns False,
            ' the clearing branch is skipped, and the value is simply stored.
            Me.Url = Global.Jalnorex.Pap05.Framework.UI.My.MySettings.Default.Framework_UI_HirobaWebService_OazukariWebService
            ' For a local endpoint, the shadowed UseDefaultCredentials setter turns credentials on
            ' but also marks them explicit. The flag is then reset to False on the next line, so a
            ' later move to a remote address still clears them. If these two lines were swapped,
            ' the setter would leave the flag True and credentials would follow the client to the
            ' remote host.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting address marks the credentials setting as explicit. Later
                ' Url changes then never switch default credentials off on their own.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that changing the address can also undo default credentials that
        ''' the constructor turned on automatically. Code holding the instance as a
        ''' SoapHttpClientProtocol reaches the base property instead and bypasses this logic.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current address is local, credentials were
                ' not chosen by a caller, and the new address is not local. For example, going
                ' from localhost on port 8080 to a remote host clears credentials. Going from
                ' localhost port 8080 to localhost port 9000 keeps them, because the new value is
                ' still local.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes through MyBase rather than Me, so that this automatic change does not
                    ' set useDefaultCredentialsSetExplicitly. A later switch back to a local
                    ' address therefore does not turn credentials on again, because only the
                    ' constructor does that.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new address is stored after the credentials decision, because the check
                ' above has to compare the old MyBase.Url with the incoming value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any assignment through this class counts as a
        ''' deliberate choice, including assigning the value it already has.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                MyBase.UseDefaultCredentials = value
                ' After this flag is set, the Url setter no longer touches credentials for the
                ' life of the instance. No member here ever resets it to False except the
                ' constructor's local-endpoint branch.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Raised once for each completed Login_LAsync call, including failed and cancelled ones.
        ''' Handlers must check the Error and Cancelled values in the event argument before reading
        ''' the result.
        ''' </summary>
        Public Event Login_LCompleted As Login_LCompletedEventHandler
        
        Public Event GetUsedSpace_LCompleted As GetUsedSpace_LCompletedEventHandler
        
        Public Event GetFolderList_LCompleted As GetFolderList_LCompletedEventHandler
        
        Public Event GetFileList_LCompleted As GetFileList_LCompletedEventHandler
        
        Public Event Register_LCompleted As Register_LCompletedEventHandler
        
        Public Event Restore_LCompleted As Restore_LCompletedEventHandler
        
        Public Event DeleteFile_LCompleted As DeleteFile_LCompletedEventHandler
        
        Public Event DeleteFileFTP_LCompleted As DeleteFileFTP_LCompletedEventHandler
        
        Public Event GetInformation_LCompleted As GetInformation_LCompletedEventHandler
        
        ''' <summary>
        ''' The V2 events follow the same contract as the first group. Each one fires only for its
        ''' own Async method, because each handler raises only its own event.
        ''' </summary>
        Public Event Login_V2_LCompleted As Login_V2_LCompletedEventHandler
        
        Public Event GetUsedSpace_V2_LCompleted As GetUsedSpace_V2_LCompletedEventHandler
        
        Public Event GetFolderList_V2_LCompleted As GetFolderList_V2_LCompletedEventHandler
        
        Public Event GetFileList_V2_LCompleted As GetFileList_V2_LCompletedEventHandler
        
        Public Event Register_V2_LCompleted As Register_V2_LCompletedEventHandler
        
        Public Event Restore_V2_LCompleted As Restore_V2_LCompletedEventHandler
        
        Public Event DeleteFile_V2_LCompleted As DeleteFile_V2_LCompletedEventHandler
        
        Public Event DeleteFileFTP_V2_LCompleted As DeleteFileFTP_V2_LCompletedEventHandler
        
        Public Event GetCustomer_V2_LCompleted As GetCustomer_V2_LCompletedEventHandler
        
        Public Event CheckFileForPublishUrl_V2_LCompleted As CheckFileForPublishUrl_V2_LCompletedEventHandler
        
        ''' <summary>
        ''' Maps Login_L to the SOAP action and request/response namespaces of the service, using
        ''' document/literal encoding with wrapped parameters. With wrapped parameters, the
        ''' arguments are written as child elements named after the VB parameters, in declaration
        ''' order. Renaming or reordering memberID or password would therefore change the XML sent,
        ''' even though the VB call sites would still compile.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/Login_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login_L(ByVal memberID As String, ByVal password As String) As Account
            ' The base class looks up this method's SOAP metadata by the name in the string. The
            ' string must match the method name exactly, or the call fails at run time. The object
            ' array must list the arguments in the same order as the parameters.
            Dim results() As Object = Me.Invoke("Login_L", New Object() {memberID, password})
            ' Invoke returns the deserialized return value as element 0 of the array. The CType
            ' fails with an InvalidCastException only if the reply holds a different type. An
            ' empty return element yields Nothing.
            Return CType(results(0),Account)
        End Function
        
        ''' <summary>
        ''' Starts the same Login_L request without blocking. The caller must later pass the
        ''' returned IAsyncResult to EndLogin_L to get the Account or to receive any exception from
        ''' the call.
        ''' </summary>
        Public Function BeginLogin_L(ByVal memberID As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Login_L", New Object() {memberID, password}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' EndInvoke blocks until the request started by the matching Begin call finishes. It
        ''' rethrows any SOAP fault or transport error at this point, and element 0 of the result
        ''' holds the return value.
        ''' </summary>
        Public Function EndLogin_L(ByVal asyncResult As System.IAsyncResult) As Account
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Account)
        End Function
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState. A call made this way gets no
        ''' state object in its Completed event and cannot be singled out with a non-Nothing
        ''' argument to CancelAsync.
        ''' </summary>
        Public Overloads Sub Login_LAsync(ByVal memberID As String, ByVal password As String)
            Me.Login_LAsync(memberID, password, Nothing)
        End Sub
        
        Public Overloads Sub Login_LAsync(ByVal memberID As String, ByVal password As String, ByVal userState As Object)
            ' Lazily binds the completion delegate on first use, so every Login_LAsync call on
            ' this instance shares one delegate instance.
            If (Me.Login_LOperationCompleted Is Nothing) Then
                Me.Login_LOperationCompleted = AddressOf Me.OnLogin_LOperationCompleted
            End If
            ' InvokeAsync returns at once. When the reply arrives, the base class posts the cached
            ' delegate through the synchronization context captured for this call, so the
            ' Completed event normally runs on the thread that started the call, such as a UI
            ' thread. userState is carried through unchanged to the event argument.
            Me.InvokeAsync("Login_L", New Object() {memberID, password}, Me.Login_LOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the base InvokeCompletedEventArgs for one finished Login_L call and turns it
        ''' into the typed Login_LCompleted event.
        ''' </summary>
        Private Sub OnLogin_LOperationCompleted(ByVal arg As Object)
            ' Login_LCompletedEvent is the hidden backing field that VB declares for the
            ' Login_LCompleted event. Checking it for Nothing skips building the argument object
            ' when no handler is attached, so a result with nobody listening is dropped silently.
            If (Not (Me.Login_LCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs here, so this cast only
                ' depends on the delegate being used through InvokeAsync as above.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The whole Results array, the Error and the Cancelled flag are forwarded. No
                ' Account is extracted here, so reading the typed result and handling a failure is
                ' left to the event argument and its handler.
                RaiseEvent Login_LCompleted(Me, New Login_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetUsedSpace_L sends one string element and returns a Capacity object. Its SOAP
        ''' attribute follows the same document/literal wrapped layout as Login_L, so the parameter
        ''' name again becomes the element name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetUsedSpace_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUsedSpace_L(ByVal ticket As String) As Capacity
            Dim results() As Object = Me.Invoke("GetUsedSpace_L", New Object() {ticket})
            Return CType(results(0),Capacity)
        End Function
        
        ''' <summary>
        ''' The Begin and End pair for GetUsedSpace_L has the same pairing rule as Login_L:
        ''' EndGetUsedSpace_L must receive the IAsyncResult returned here.
        ''' </summary>
        Public Function BeginGetUsedSpace_L(ByVal ticket As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetUsedSpace_L", New Object() {ticket}, callback, asyncState)
        End Function
        
        Public Function EndGetUsedSpace_L(ByVal asyncResult As System.IAsyncResult) As Capacity
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Capacity)
        End Function
        
        Public Overloads Sub GetUsedSpace_LAsync(ByVal ticket As String)
            Me.GetUsedSpace_LAsync(ticket, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy binding and InvokeAsync flow as Login_LAsync, but with
        ''' GetUsedSpace_LOperationCompleted, so its completion raises only GetUsedSpace_LCompleted.
        ''' </summary>
        Public Overloads Sub GetUsedSpace_LAsync(ByVal ticket As String, ByVal userState As Object)
            If (Me.GetUsedSpace_LOperationCompleted Is Nothing) Then
                Me.GetUsedSpace_LOperationCompleted = AddressOf Me.OnGetUsedSpace_LOperationCompleted
            End If
            Me.InvokeAsync("GetUsedSpace_L", New Object() {ticket}, Me.GetUsedSpace_LOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Checks its own event's backing field before building GetUsedSpace_LCompletedEventArgs.
        ''' Its handlers are independent of the Login_L ones.
        ''' </summary>
        Private Sub OnGetUsedSpace_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUsedSpace_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUsedSpace_LCompleted(Me, New GetUsedSpace_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The Boolean ePAP is serialized as an XML boolean element after the string element, in
        ''' that order. Swapping the two parameters would change the request XML.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetFolderList_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFolderList_L(ByVal ticket As String, ByVal ePAP As Boolean) As FolderList
            Dim results() As Object = Me.Invoke("GetFolderList_L", New Object() {ticket, ePAP})
            Return CType(results(0),FolderList)
        End Function
        
        Public Function BeginGetFolderList_L(ByVal ticket As String, ByVal ePAP As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFolderList_L", New Object() {ticket, ePAP}, callback, asyncState)
        End Function
        
        Public Function EndGetFolderList_L(ByVal asyncResult As System.IAsyncResult) As FolderList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FolderList)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState, as the other short overloads do, and forwards the ePAP
        ''' value unchanged.
        ''' </summary>
        Public Overloads Sub GetFolderList_LAsync(ByVal ticket As String, ByVal ePAP As Boolean)
            Me.GetFolderList_LAsync(ticket, ePAP, Nothing)
        End Sub
        
        Public Overloads Sub GetFolderList_LAsync(ByVal ticket As String, ByVal ePAP As Boolean, ByVal userState As Object)
            If (Me.GetFolderList_LOperationCompleted Is Nothing) Then
                Me.GetFolderList_LOperationCompleted = AddressOf Me.OnGetFolderList_LOperationCompleted
            End If
            Me.InvokeAsync("GetFolderList_L", New Object() {ticket, ePAP}, Me.GetFolderList_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFolderList_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFolderList_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFolderList_LCompleted(Me, New GetFolderList_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a single FileSearchRequest object. The XmlSerializer writes its public members as
        ''' nested elements under the wrapper, so changing the members of that type changes this
        ''' request too.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetFileList_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFileList_L(ByVal fileSearchRequest As FileSearchRequest) As FileList
            Dim results() As Object = Me.Invoke("GetFileList_L", New Object() {fileSearchRequest})
            Return CType(results(0),FileList)
        End Function
        
        Public Function BeginGetFileList_L(ByVal fileSearchRequest As FileSearchRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFileList_L", New Object() {fileSearchRequest}, callback, asyncState)
        End Function
        
        Public Function EndGetFileList_L(ByVal asyncResult As System.IAsyncResult) As FileList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileList)
        End Function
        
        Public Overloads Sub GetFileList_LAsync(ByVal fileSearchRequest As FileSearchRequest)
            Me.GetFileList_LAsync(fileSearchRequest, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses the GetFileList_LOperationCompleted field, which is set only on the first call on
        ''' this instance.
        ''' </summary>
        Public Overloads Sub GetFileList_LAsync(ByVal fileSearchRequest As FileSearchRequest, ByVal userState As Object)
            If (Me.GetFileList_LOperationCompleted Is Nothing) Then
                Me.GetFileList_LOperationCompleted = AddressOf Me.OnGetFileList_LOperationCompleted
            End If
            Me.InvokeAsync("GetFileList_L", New Object() {fileSearchRequest}, Me.GetFileList_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFileList_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFileList_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFileList_LCompleted(Me, New GetFileList_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Register_L sends one FileRegistRequest object and returns a FileRegistResponse. A
        ''' failure reported as a SOAP fault is thrown by Invoke rather than returned as a response
        ''' object.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/Register_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Register_L(ByVal fileRegistRequest As FileRegistRequest) As FileRegistResponse
            Dim results() As Object = Me.Invoke("Register_L", New Object() {fileRegistRequest})
            Return CType(results(0),FileRegistResponse)
        End Function
        
        Public Function BeginRegister_L(ByVal fileRegistRequest As FileRegistRequest, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Register_L", New Object() {fileRegistRequest}, callback, asyncState)
        End Function
        
        Public Function EndRegister_L(ByVal asyncResult As System.IAsyncResult) As FileRegistResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileRegistResponse)
        End Function
        
        ''' <summary>
        ''' The short overload forwards the request object as is, and userState is Nothing.
        ''' </summary>
        Public Overloads Sub Register_LAsync(ByVal fileRegistRequest As FileRegistRequest)
            Me.Register_LAsync(fileRegistRequest, Nothing)
        End Sub
        
        Public Overloads Sub Register_LAsync(ByVal fileRegistRequest As FileRegistRequest, ByVal userState As Object)
            If (Me.Register_LOperationCompleted Is Nothing) Then
                Me.Register_LOperationCompleted = AddressOf Me.OnRegister_LOperationCompleted
            End If
            ' The FileRegistRequest object is captured in the argument array and serialized later
            ' on a worker thread. Changing it after this call returns can race with that
            ' serialization.
            Me.InvokeAsync("Register_L", New Object() {fileRegistRequest}, Me.Register_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnRegister_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.Register_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Register_LCompleted(Me, New Register_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Restore_L sends three string elements in the order ticket, folderID, fileID. All three
        ''' share the String type, so swapping arguments at a call site compiles but sends the wrong
        ''' identifiers.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/Restore_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Restore_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String) As FileDownloadResponse
            Dim results() As Object = Me.Invoke("Restore_L", New Object() {ticket, folderID, fileID})
            Return CType(results(0),FileDownloadResponse)
        End Function
        
        ''' <summary>
        ''' Begin variant for Restore_L. The argument array is built in the same order as in the
        ''' synchronous call.
        ''' </summary>
        Public Function BeginRestore_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Restore_L", New Object() {ticket, folderID, fileID}, callback, asyncState)
        End Function
        
        Public Function EndRestore_L(ByVal asyncResult As System.IAsyncResult) As FileDownloadResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileDownloadResponse)
        End Function
        
        Public Overloads Sub Restore_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String)
            Me.Restore_LAsync(ticket, folderID, fileID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Restore_LAsync binds OnRestore_LOperationCompleted once, then starts the call with the
        ''' three identifiers and userState.
        ''' </summary>
        Public Overloads Sub Restore_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal userState As Object)
            If (Me.Restore_LOperationCompleted Is Nothing) Then
                Me.Restore_LOperationCompleted = AddressOf Me.OnRestore_LOperationCompleted
            End If
            Me.InvokeAsync("Restore_L", New Object() {ticket, folderID, fileID}, Me.Restore_LOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises Restore_LCompleted with the base result. A handler must check Error before using
        ''' the FileDownloadResponse.
        ''' </summary>
        Private Sub OnRestore_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.Restore_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Restore_LCompleted(Me, New Restore_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DeleteFile_L takes the same three strings as Restore_L but maps to a different SOAP
        ''' action, so the action string in this attribute is what selects the operation on the
        ''' server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/DeleteFile_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteFile_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String) As DeleteFileResponse
            Dim results() As Object = Me.Invoke("DeleteFile_L", New Object() {ticket, folderID, fileID})
            Return CType(results(0),DeleteFileResponse)
        End Function
        
        Public Function BeginDeleteFile_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteFile_L", New Object() {ticket, folderID, fileID}, callback, asyncState)
        End Function
        
        Public Function EndDeleteFile_L(ByVal asyncResult As System.IAsyncResult) As DeleteFileResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DeleteFileResponse)
        End Function
        
        Public Overloads Sub DeleteFile_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String)
            Me.DeleteFile_LAsync(ticket, folderID, fileID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Uses its own delegate field, so a delete that completes cannot raise the Restore_L or
        ''' any other operation's event.
        ''' </summary>
        Public Overloads Sub DeleteFile_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal userState As Object)
            If (Me.DeleteFile_LOperationCompleted Is Nothing) Then
                Me.DeleteFile_LOperationCompleted = AddressOf Me.OnDeleteFile_LOperationCompleted
            End If
            Me.InvokeAsync("DeleteFile_L", New Object() {ticket, folderID, fileID}, Me.DeleteFile_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteFile_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteFile_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteFile_LCompleted(Me, New DeleteFile_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DeleteFileFTP_L identifies the target by a fileName string instead of folder and file
        ''' identifiers. It returns a DeleteFTPFileResponse, which is a different type from
        ''' DeleteFileResponse.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/DeleteFileFTP_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteFileFTP_L(ByVal ticket As String, ByVal fileName As String) As DeleteFTPFileResponse
            Dim results() As Object = Me.Invoke("DeleteFileFTP_L", New Object() {ticket, fileName})
            Return CType(results(0),DeleteFTPFileResponse)
        End Function
        
        Public Function BeginDeleteFileFTP_L(ByVal ticket As String, ByVal fileName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteFileFTP_L", New Object() {ticket, fileName}, callback, asyncState)
        End Function
        
        Public Function EndDeleteFileFTP_L(ByVal asyncResult As System.IAsyncResult) As DeleteFTPFileResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DeleteFTPFileResponse)
        End Function
        
        Public Overloads Sub DeleteFileFTP_LAsync(ByVal ticket As String, ByVal fileName As String)
            Me.DeleteFileFTP_LAsync(ticket, fileName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same InvokeAsync flow, with the two string arguments and the
        ''' DeleteFileFTP_LOperationCompleted delegate.
        ''' </summary>
        Public Overloads Sub DeleteFileFTP_LAsync(ByVal ticket As String, ByVal fileName As String, ByVal userState As Object)
            If (Me.DeleteFileFTP_LOperationCompleted Is Nothing) Then
                Me.DeleteFileFTP_LOperationCompleted = AddressOf Me.OnDeleteFileFTP_LOperationCompleted
            End If
            Me.InvokeAsync("DeleteFileFTP_L", New Object() {ticket, fileName}, Me.DeleteFileFTP_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteFileFTP_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteFileFTP_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteFileFTP_LCompleted(Me, New DeleteFileFTP_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetInformation_L takes no parameters, so the wrapped request element is sent with no
        ''' children.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetInformation_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInformation_L() As Information
            ' New Object(-1) {} is a zero-length array, so no arguments are passed. Invoke still
            ' returns a result array whose element 0 holds the Information value.
            Dim results() As Object = Me.Invoke("GetInformation_L", New Object(-1) {})
            Return CType(results(0),Information)
        End Function
        
        Public Function BeginGetInformation_L(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetInformation_L", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetInformation_L(ByVal asyncResult As System.IAsyncResult) As Information
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Information)
        End Function
        
        ''' <summary>
        ''' The only Async overload without operation arguments. It forwards Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetInformation_LAsync()
            Me.GetInformation_LAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetInformation_LAsync(ByVal userState As Object)
            If (Me.GetInformation_LOperationCompleted Is Nothing) Then
                Me.GetInformation_LOperationCompleted = AddressOf Me.OnGetInformation_LOperationCompleted
            End If
            ' Passes the zero-length argument array together with the cached delegate. Cancelling
            ' works as for the other calls, through the userState value.
            Me.InvokeAsync("GetInformation_L", New Object(-1) {}, Me.GetInformation_LOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetInformation_LCompleted even when the call failed, with Error set in that case.
        ''' </summary>
        Private Sub OnGetInformation_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetInformation_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetInformation_LCompleted(Me, New GetInformation_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Login_V2_L sends five strings in the fixed order memberID, password, programKbn,
        ''' customerId, appVersion, and returns an AccountEx instead of Login_L's Account. Because
        ''' all five are strings, the order at call sites is not checked by the compiler.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/Login_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Login_V2_L(ByVal memberID As String, ByVal password As String, ByVal programKbn As String, ByVal customerId As String, ByVal appVersion As String) As AccountEx
            Dim results() As Object = Me.Invoke("Login_V2_L", New Object() {memberID, password, programKbn, customerId, appVersion})
            Return CType(results(0),AccountEx)
        End Function
        
        ''' <summary>
        ''' Builds the same five-element array as the synchronous call, so the Begin and synchronous
        ''' paths send identical requests.
        ''' </summary>
        Public Function BeginLogin_V2_L(ByVal memberID As String, ByVal password As String, ByVal programKbn As String, ByVal customerId As String, ByVal appVersion As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Login_V2_L", New Object() {memberID, password, programKbn, customerId, appVersion}, callback, asyncState)
        End Function
        
        Public Function EndLogin_V2_L(ByVal asyncResult As System.IAsyncResult) As AccountEx
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),AccountEx)
        End Function
        
        Public Overloads Sub Login_V2_LAsync(ByVal memberID As String, ByVal password As String, ByVal programKbn As String, ByVal customerId As String, ByVal appVersion As String)
            Me.Login_V2_LAsync(memberID, password, programKbn, customerId, appVersion, Nothing)
        End Sub
        
        ''' <summary>
        ''' Each V2 Async method binds its own OnXxx_V2_L handler. Login_V2_LAsync completions
        ''' therefore raise Login_V2_LCompleted and never Login_LCompleted.
        ''' </summary>
        Public Overloads Sub Login_V2_LAsync(ByVal memberID As String, ByVal password As String, ByVal programKbn As String, ByVal customerId As String, ByVal appVersion As String, ByVal userState As Object)
            If (Me.Login_V2_LOperationCompleted Is Nothing) Then
                Me.Login_V2_LOperationCompleted = AddressOf Me.OnLogin_V2_LOperationCompleted
            End If
            Me.InvokeAsync("Login_V2_L", New Object() {memberID, password, programKbn, customerId, appVersion}, Me.Login_V2_LOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Wraps the base result in Login_V2_LCompletedEventArgs. The handler has to cast and check
        ''' the result as with the first group.
        ''' </summary>
        Private Sub OnLogin_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.Login_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Login_V2_LCompleted(Me, New Login_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetUsedSpace_V2_L adds a customerId element after the first string and returns
        ''' CapacityEx. Otherwise it matches GetUsedSpace_L.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetUsedSpace_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUsedSpace_V2_L(ByVal ticket As String, ByVal customerId As String) As CapacityEx
            Dim results() As Object = Me.Invoke("GetUsedSpace_V2_L", New Object() {ticket, customerId})
            Return CType(results(0),CapacityEx)
        End Function
        
        Public Function BeginGetUsedSpace_V2_L(ByVal ticket As String, ByVal customerId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetUsedSpace_V2_L", New Object() {ticket, customerId}, callback, asyncState)
        End Function
        
        Public Function EndGetUsedSpace_V2_L(ByVal asyncResult As System.IAsyncResult) As CapacityEx
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),CapacityEx)
        End Function
        
        Public Overloads Sub GetUsedSpace_V2_LAsync(ByVal ticket As String, ByVal customerId As String)
            Me.GetUsedSpace_V2_LAsync(ticket, customerId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the V2 used-space call with the two strings in the same order as the synchronous
        ''' variant.
        ''' </summary>
        Public Overloads Sub GetUsedSpace_V2_LAsync(ByVal ticket As String, ByVal customerId As String, ByVal userState As Object)
            If (Me.GetUsedSpace_V2_LOperationCompleted Is Nothing) Then
                Me.GetUsedSpace_V2_LOperationCompleted = AddressOf Me.OnGetUsedSpace_V2_LOperationCompleted
            End If
            Me.InvokeAsync("GetUsedSpace_V2_L", New Object() {ticket, customerId}, Me.GetUsedSpace_V2_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUsedSpace_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUsedSpace_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUsedSpace_V2_LCompleted(Me, New GetUsedSpace_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The third parameter's name, tergetCustomerId, is also its XML element name under the
        ''' wrapped style. It has to keep exactly this spelling to match what the service reads.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetFolderList_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFolderList_V2_L(ByVal ticket As String, ByVal folderTarget As String, ByVal tergetCustomerId As String) As FolderListEx
            Dim results() As Object = Me.Invoke("GetFolderList_V2_L", New Object() {ticket, folderTarget, tergetCustomerId})
            Return CType(results(0),FolderListEx)
        End Function
        
        Public Function BeginGetFolderList_V2_L(ByVal ticket As String, ByVal folderTarget As String, ByVal tergetCustomerId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFolderList_V2_L", New Object() {ticket, folderTarget, tergetCustomerId}, callback, asyncState)
        End Function
        
        Public Function EndGetFolderList_V2_L(ByVal asyncResult As System.IAsyncResult) As FolderListEx
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FolderListEx)
        End Function
        
        Public Overloads Sub GetFolderList_V2_LAsync(ByVal ticket As String, ByVal folderTarget As String, ByVal tergetCustomerId As String)
            Me.GetFolderList_V2_LAsync(ticket, folderTarget, tergetCustomerId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Forwards folderTarget and tergetCustomerId unchanged, so the same element-name rule
        ''' applies to this asynchronous path.
        ''' </summary>
        Public Overloads Sub GetFolderList_V2_LAsync(ByVal ticket As String, ByVal folderTarget As String, ByVal tergetCustomerId As String, ByVal userState As Object)
            If (Me.GetFolderList_V2_LOperationCompleted Is Nothing) Then
                Me.GetFolderList_V2_LOperationCompleted = AddressOf Me.OnGetFolderList_V2_LOperationCompleted
            End If
            Me.InvokeAsync("GetFolderList_V2_L", New Object() {ticket, folderTarget, tergetCustomerId}, Me.GetFolderList_V2_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFolderList_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFolderList_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFolderList_V2_LCompleted(Me, New GetFolderList_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' GetFileList_V2_L sends a FileSearchRequestEx followed by a customerID string and returns
        ''' a FileListEx.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetFileList_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFileList_V2_L(ByVal fileSearchRequest As FileSearchRequestEx, ByVal customerID As String) As FileListEx
            Dim results() As Object = Me.Invoke("GetFileList_V2_L", New Object() {fileSearchRequest, customerID})
            Return CType(results(0),FileListEx)
        End Function
        
        Public Function BeginGetFileList_V2_L(ByVal fileSearchRequest As FileSearchRequestEx, ByVal customerID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFileList_V2_L", New Object() {fileSearchRequest, customerID}, callback, asyncState)
        End Function
        
        Public Function EndGetFileList_V2_L(ByVal asyncResult As System.IAsyncResult) As FileListEx
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileListEx)
        End Function
        
        Public Overloads Sub GetFileList_V2_LAsync(ByVal fileSearchRequest As FileSearchRequestEx, ByVal customerID As String)
            Me.GetFileList_V2_LAsync(fileSearchRequest, customerID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The search object and customerID are captured in the argument array for serialization on
        ''' a worker thread, so callers should not change the request object until the Completed
        ''' event fires.
        ''' </summary>
        Public Overloads Sub GetFileList_V2_LAsync(ByVal fileSearchRequest As FileSearchRequestEx, ByVal customerID As String, ByVal userState As Object)
            If (Me.GetFileList_V2_LOperationCompleted Is Nothing) Then
                Me.GetFileList_V2_LOperationCompleted = AddressOf Me.OnGetFileList_V2_LOperationCompleted
            End If
            Me.InvokeAsync("GetFileList_V2_L", New Object() {fileSearchRequest, customerID}, Me.GetFileList_V2_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetFileList_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetFileList_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetFileList_V2_LCompleted(Me, New GetFileList_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Register_V2_L sends the request object, a CustomerID element written with a capital C
        ''' because the element name follows the parameter name, and the Boolean registForceFlg. It
        ''' returns FileRegistResponseEx.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/Register_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Register_V2_L(ByVal fileRegistRequest As FileRegistRequestEx, ByVal CustomerID As String, ByVal registForceFlg As Boolean) As FileRegistResponseEx
            Dim results() As Object = Me.Invoke("Register_V2_L", New Object() {fileRegistRequest, CustomerID, registForceFlg})
            Return CType(results(0),FileRegistResponseEx)
        End Function
        
        Public Function BeginRegister_V2_L(ByVal fileRegistRequest As FileRegistRequestEx, ByVal CustomerID As String, ByVal registForceFlg As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Register_V2_L", New Object() {fileRegistRequest, CustomerID, registForceFlg}, callback, asyncState)
        End Function
        
        Public Function EndRegister_V2_L(ByVal asyncResult As System.IAsyncResult) As FileRegistResponseEx
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileRegistResponseEx)
        End Function
        
        Public Overloads Sub Register_V2_LAsync(ByVal fileRegistRequest As FileRegistRequestEx, ByVal CustomerID As String, ByVal registForceFlg As Boolean)
            Me.Register_V2_LAsync(fileRegistRequest, CustomerID, registForceFlg, Nothing)
        End Sub
        
        ''' <summary>
        ''' The Boolean is boxed into the argument array together with the request object and
        ''' CustomerID, in the same order as the synchronous method.
        ''' </summary>
        Public Overloads Sub Register_V2_LAsync(ByVal fileRegistRequest As FileRegistRequestEx, ByVal CustomerID As String, ByVal registForceFlg As Boolean, ByVal userState As Object)
            If (Me.Register_V2_LOperationCompleted Is Nothing) Then
                Me.Register_V2_LOperationCompleted = AddressOf Me.OnRegister_V2_LOperationCompleted
            End If
            Me.InvokeAsync("Register_V2_L", New Object() {fileRegistRequest, CustomerID, registForceFlg}, Me.Register_V2_LOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises Register_V2_LCompleted. The FileRegistResponseEx result is reached through the
        ''' Results array that is forwarded here.
        ''' </summary>
        Private Sub OnRegister_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.Register_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Register_V2_LCompleted(Me, New Register_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Restore_V2_L appends customerID to Restore_L's three identifiers but returns the same
        ''' FileDownloadResponse type, so code that handles responses can serve both versions.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/Restore_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Restore_V2_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal customerID As String) As FileDownloadResponse
            Dim results() As Object = Me.Invoke("Restore_V2_L", New Object() {ticket, folderID, fileID, customerID})
            Return CType(results(0),FileDownloadResponse)
        End Function
        
        Public Function BeginRestore_V2_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal customerID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Restore_V2_L", New Object() {ticket, folderID, fileID, customerID}, callback, asyncState)
        End Function
        
        Public Function EndRestore_V2_L(ByVal asyncResult As System.IAsyncResult) As FileDownloadResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileDownloadResponse)
        End Function
        
        Public Overloads Sub Restore_V2_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal customerID As String)
            Me.Restore_V2_LAsync(ticket, folderID, fileID, customerID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same four-string order as the synchronous call. A mismatch between the two paths would
        ''' send a different request.
        ''' </summary>
        Public Overloads Sub Restore_V2_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal customerID As String, ByVal userState As Object)
            If (Me.Restore_V2_LOperationCompleted Is Nothing) Then
                Me.Restore_V2_LOperationCompleted = AddressOf Me.OnRestore_V2_LOperationCompleted
            End If
            Me.InvokeAsync("Restore_V2_L", New Object() {ticket, folderID, fileID, customerID}, Me.Restore_V2_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnRestore_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.Restore_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Restore_V2_LCompleted(Me, New Restore_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DeleteFile_V2_L has the same parameters and return type as DeleteFile_L. Only the method
        ''' name string and the SOAP action decide which server operation runs.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/DeleteFile_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteFile_V2_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String) As DeleteFileResponse
            Dim results() As Object = Me.Invoke("DeleteFile_V2_L", New Object() {ticket, folderID, fileID})
            Return CType(results(0),DeleteFileResponse)
        End Function
        
        Public Function BeginDeleteFile_V2_L(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteFile_V2_L", New Object() {ticket, folderID, fileID}, callback, asyncState)
        End Function
        
        Public Function EndDeleteFile_V2_L(ByVal asyncResult As System.IAsyncResult) As DeleteFileResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DeleteFileResponse)
        End Function
        
        Public Overloads Sub DeleteFile_V2_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String)
            Me.DeleteFile_V2_LAsync(ticket, folderID, fileID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Binds OnDeleteFile_V2_LOperationCompleted, keeping V2 delete completions separate from
        ''' DeleteFile_LCompleted.
        ''' </summary>
        Public Overloads Sub DeleteFile_V2_LAsync(ByVal ticket As String, ByVal folderID As String, ByVal fileID As String, ByVal userState As Object)
            If (Me.DeleteFile_V2_LOperationCompleted Is Nothing) Then
                Me.DeleteFile_V2_LOperationCompleted = AddressOf Me.OnDeleteFile_V2_LOperationCompleted
            End If
            Me.InvokeAsync("DeleteFile_V2_L", New Object() {ticket, folderID, fileID}, Me.DeleteFile_V2_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteFile_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteFile_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteFile_V2_LCompleted(Me, New DeleteFile_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' DeleteFileFTP_V2_L mirrors DeleteFileFTP_L's two strings and DeleteFTPFileResponse
        ''' result, and differs only by operation name.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/DeleteFileFTP_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeleteFileFTP_V2_L(ByVal ticket As String, ByVal fileName As String) As DeleteFTPFileResponse
            Dim results() As Object = Me.Invoke("DeleteFileFTP_V2_L", New Object() {ticket, fileName})
            Return CType(results(0),DeleteFTPFileResponse)
        End Function
        
        Public Function BeginDeleteFileFTP_V2_L(ByVal ticket As String, ByVal fileName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteFileFTP_V2_L", New Object() {ticket, fileName}, callback, asyncState)
        End Function
        
        Public Function EndDeleteFileFTP_V2_L(ByVal asyncResult As System.IAsyncResult) As DeleteFTPFileResponse
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),DeleteFTPFileResponse)
        End Function
        
        Public Overloads Sub DeleteFileFTP_V2_LAsync(ByVal ticket As String, ByVal fileName As String)
            Me.DeleteFileFTP_V2_LAsync(ticket, fileName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches its delegate in DeleteFileFTP_V2_LOperationCompleted on first use, then starts
        ''' the call.
        ''' </summary>
        Public Overloads Sub DeleteFileFTP_V2_LAsync(ByVal ticket As String, ByVal fileName As String, ByVal userState As Object)
            If (Me.DeleteFileFTP_V2_LOperationCompleted Is Nothing) Then
                Me.DeleteFileFTP_V2_LOperationCompleted = AddressOf Me.OnDeleteFileFTP_V2_LOperationCompleted
            End If
            Me.InvokeAsync("DeleteFileFTP_V2_L", New Object() {ticket, fileName}, Me.DeleteFileFTP_V2_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteFileFTP_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteFileFTP_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeleteFileFTP_V2_LCompleted(Me, New DeleteFileFTP_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The parameter name custmerId becomes the request element name. It must keep this
        ''' spelling unless the service's element name changes with it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/GetCustomer_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCustomer_V2_L(ByVal ticket As String, ByVal custmerId As String) As Customer
            Dim results() As Object = Me.Invoke("GetCustomer_V2_L", New Object() {ticket, custmerId})
            Return CType(results(0),Customer)
        End Function
        
        Public Function BeginGetCustomer_V2_L(ByVal ticket As String, ByVal custmerId As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetCustomer_V2_L", New Object() {ticket, custmerId}, callback, asyncState)
        End Function
        
        Public Function EndGetCustomer_V2_L(ByVal asyncResult As System.IAsyncResult) As Customer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Customer)
        End Function
        
        Public Overloads Sub GetCustomer_V2_LAsync(ByVal ticket As String, ByVal custmerId As String)
            Me.GetCustomer_V2_LAsync(ticket, custmerId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Forwards custmerId unchanged. The Customer result reaches handlers through
        ''' GetCustomer_V2_LCompleted.
        ''' </summary>
        Public Overloads Sub GetCustomer_V2_LAsync(ByVal ticket As String, ByVal custmerId As String, ByVal userState As Object)
            If (Me.GetCustomer_V2_LOperationCompleted Is Nothing) Then
                Me.GetCustomer_V2_LOperationCompleted = AddressOf Me.OnGetCustomer_V2_LOperationCompleted
            End If
            Me.InvokeAsync("GetCustomer_V2_L", New Object() {ticket, custmerId}, Me.GetCustomer_V2_LOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCustomer_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCustomer_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCustomer_V2_LCompleted(Me, New GetCustomer_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' CheckFileForPublishUrl_V2_L sends a whole FileListEx and receives a FileListEx back. The
        ''' reply is a new deserialized object, not the instance passed in, so callers must use the
        ''' returned list to see the service's result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/oazukariwebservice/CheckFileForPublishUrl_V2_L", RequestNamespace:="http://tempuri.org/oazukariwebservice", ResponseNamespace:="http://tempuri.org/oazukariwebservice", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckFileForPublishUrl_V2_L(ByVal ticket As String, ByVal customerID As String, ByVal folderID As String, ByVal fileList As FileListEx) As FileListEx
            Dim results() As Object = Me.Invoke("CheckFileForPublishUrl_V2_L", New Object() {ticket, customerID, folderID, fileList})
            Return CType(results(0),FileListEx)
        End Function
        
        Public Function BeginCheckFileForPublishUrl_V2_L(ByVal ticket As String, ByVal customerID As String, ByVal folderID As String, ByVal fileList As FileListEx, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("CheckFileForPublishUrl_V2_L", New Object() {ticket, customerID, folderID, fileList}, callback, asyncState)
        End Function
        
        Public Function EndCheckFileForPublishUrl_V2_L(ByVal asyncResult As System.IAsyncResult) As FileListEx
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileListEx)
        End Function
        
        Public Overloads Sub CheckFileForPublishUrl_V2_LAsync(ByVal ticket As String, ByVal customerID As String, ByVal folderID As String, ByVal fileList As FileListEx)
            Me.CheckFileForPublishUrl_V2_LAsync(ticket, customerID, folderID, fileList, Nothing)
        End Sub
        
        ''' <summary>
        ''' The FileListEx argument is serialized on a worker thread after this returns, so the
        ''' caller's list should not be changed until the Completed event arrives.
        ''' </summary>
        Public Overloads Sub CheckFileForPublishUrl_V2_LAsync(ByVal ticket As String, ByVal customerID As String, ByVal folderID As String, ByVal fileList As FileListEx, ByVal userState As Object)
            If (Me.CheckFileForPublishUrl_V2_LOperationCompleted Is Nothing) Then
                Me.CheckFileForPublishUrl_V2_LOperationCompleted = AddressOf Me.OnCheckFileForPublishUrl_V2_LOperationCompleted
            End If
            Me.InvokeAsync("CheckFileForPublishUrl_V2_L", New Object() {ticket, customerID, folderID, fileList}, Me.CheckFileForPublishUrl_V2_LOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises CheckFileForPublishUrl_V2_LCompleted. This is the last operation handler and
        ''' follows the same backing-field check as the others.
        ''' </summary>
        Private Sub OnCheckFileForPublishUrl_V2_LOperationCompleted(ByVal arg As Object)
            If (Not (Me.CheckFileForPublishUrl_V2_LCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckFileForPublishUrl_V2_LCompleted(Me, New CheckFileForPublishUrl_V2_LCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels the pending Async call started with the same userState. Its Completed event
        ''' still fires, with Cancelled set to True. This member is shadowed, so a caller typed as
        ''' the base class calls the base method directly with the same effect.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Treats an address as a local development endpoint only when its host is localhost,
        ''' compared without regard to case, and its port is 1024 or higher. For example, localhost
        ''' on port 8080 returns True, while localhost on the default HTTP port 80 returns False.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A Nothing address counts as not local. This check is what lets the constructor's
            ' first Url assignment pass while MyBase.Url is still unset.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri needs an absolute address here. A relative or malformed string makes this
            ' constructor throw a UriFormatException, which then escapes from the Url setter or
            ' the constructor.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace

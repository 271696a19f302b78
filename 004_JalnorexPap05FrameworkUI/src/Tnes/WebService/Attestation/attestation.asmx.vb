' Acts as a SOAP client for two remote operations: one sends a member ID and password and gets
' back an Account, and the other sends a key string and gets back a string. Each operation comes
' in three forms: blocking, Begin/End, and event-based with a completion event. The event-based
' form posts its result through a callback that is created once and raises an event carrying a
' completed-args object. The constructor and the shadowed Url and UseDefaultCredentials properties
' work together to turn on default credentials only for a localhost endpoint. They keep track of
' whether a caller chose the setting so that a later Url change does not override that choice.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Namespace Tnes.WebService.Attestation

	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Web.Services.WebServiceBindingAttribute(Name:="attestationSoap", [Namespace]:="http://tempuri.org/login/attestation")>  _
	Public Class attestation
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
		''' <summary>
		''' Created on first use by the matching Async method and then reused for every later call.
		''' </summary>
		Private getAttestationKeyOperationCompleted As System.Threading.SendOrPostCallback
		
		Private checkAttestationKeyOperationCompleted As System.Threading.SendOrPostCallback
		
		''' <summary>
		''' True once a caller has set UseDefaultCredentials, or when the starting URL is not local.
		''' While it is False, moving Url off localhost turns default credentials off again.
		''' </summary>
		Private useDefaultCredentialsSetExplicitly As Boolean
		
		Public Sub New()
			MyBase.New
			Me.Url = "http://webserver.example/webservice/login/attestation.asmx"
			' The order matters here. Setting UseDefaultCredentials goes through the shadowing
			' setter, which marks the flag True, so the next line must reset it to False to record
			' that the choice was automatic.
			If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
				Me.UseDefaultCredentials = true
				Me.useDefaultCredentialsSetExplicitly = false
			Else
				Me.useDefaultCredentialsSetExplicitly = true
			End If
		End Sub
		
		''' <summary>
		''' Shadows, not Overrides: code holding this object as its base type reaches the base Url
		''' directly and skips this credential handling.
		''' </summary>
		Public Shadows Property Url() As String
			Get
				Return MyBase.Url
			End Get
			Set
				' For example, with a starting URL at localhost on port 8080 and the flag False,
				' assigning a remote URL clears default credentials. MyBase is used so the flag
				' stays False.
				If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
							AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
							AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
					MyBase.UseDefaultCredentials = false
				End If
				MyBase.Url = value
			End Set
		End Property
		
		''' <summary>
		''' Shadowed for the same reason as Url. Any assignment through this class counts as the
		''' caller's explicit choice.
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
		
		Public Event getAttestationKeyCompleted As getAttestationKeyCompletedEventHandler
		
		Public Event checkAttestationKeyCompleted As checkAttestationKeyCompletedEventHandler
		
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/login/attestation/getAttestationKey", RequestNamespace:="http://tempuri.org/login/attestation", ResponseNamespace:="http://tempuri.org/login/attestation", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function getAttestationKey(ByVal memberId As String, ByVal password As String) As Account
			' Blocks until the SOAP reply arrives. The operation name and argument order must
			' match the remote operation, and the first element of the reply is the return value.
			Dim results() As Object = Me.Invoke("getAttestationKey", New Object() {memberId, password})
			Return CType(results(0),Account)
		End Function
		
		''' <summary>
		''' Must be paired with EndgetAttestationKey on the returned IAsyncResult to get the Account
		''' or the call's exception.
		''' </summary>
		Public Function BegingetAttestationKey(ByVal memberId As String, ByVal password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
			Return Me.BeginInvoke("getAttestationKey", New Object() {memberId, password}, callback, asyncState)
		End Function
		
		Public Function EndgetAttestationKey(ByVal asyncResult As System.IAsyncResult) As Account
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0),Account)
		End Function
		
		Public Overloads Sub getAttestationKeyAsync(ByVal memberId As String, ByVal password As String)
			Me.getAttestationKeyAsync(memberId, password, Nothing)
		End Sub
		
		''' <summary>
		''' InvokeAsync captures the current synchronization context, so the completion callback
		''' runs on the calling thread's context, such as a UI thread. userState identifies the call
		''' to CancelAsync.
		''' </summary>
		Public Overloads Sub getAttestationKeyAsync(ByVal memberId As String, ByVal password As String, ByVal userState As Object)
			If (Me.getAttestationKeyOperationCompleted Is Nothing) Then
				Me.getAttestationKeyOperationCompleted = AddressOf Me.OngetAttestationKeyOperationCompleted
			End If
			Me.InvokeAsync("getAttestationKey", New Object() {memberId, password}, Me.getAttestationKeyOperationCompleted, userState)
		End Sub
		
		Private Sub OngetAttestationKeyOperationCompleted(ByVal arg As Object)
			' The event's backing field is Nothing when no handler is attached, and then the
			' results are dropped without building an args object.
			If (Not (Me.getAttestationKeyCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				RaiseEvent getAttestationKeyCompleted(Me, New getAttestationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/login/attestation/checkAttestationKey", RequestNamespace:="http://tempuri.org/login/attestation", ResponseNamespace:="http://tempuri.org/login/attestation", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function checkAttestationKey(ByVal attestationKey As String) As String
			' Same blocking pattern, with a single string argument and a string result.
			Dim results() As Object = Me.Invoke("checkAttestationKey", New Object() {attestationKey})
			Return CType(results(0),String)
		End Function
		
		Public Function BegincheckAttestationKey(ByVal attestationKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
			Return Me.BeginInvoke("checkAttestationKey", New Object() {attestationKey}, callback, asyncState)
		End Function
		
		Public Function EndcheckAttestationKey(ByVal asyncResult As System.IAsyncResult) As String
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0),String)
		End Function
		
		Public Overloads Sub checkAttestationKeyAsync(ByVal attestationKey As String)
			Me.checkAttestationKeyAsync(attestationKey, Nothing)
		End Sub
		
		''' <summary>
		''' Same lazy-callback pattern as getAttestationKeyAsync.
		''' </summary>
		Public Overloads Sub checkAttestationKeyAsync(ByVal attestationKey As String, ByVal userState As Object)
			If (Me.checkAttestationKeyOperationCompleted Is Nothing) Then
				Me.checkAttestationKeyOperationCompleted = AddressOf Me.OncheckAttestationKeyOperationCompleted
			End If
			Me.InvokeAsync("checkAttestationKey", New Object() {attestationKey}, Me.checkAttestationKeyOperationCompleted, userState)
		End Sub
		
		Private Sub OncheckAttestationKeyOperationCompleted(ByVal arg As Object)
			If (Not (Me.checkAttestationKeyCompletedEvent) Is Nothing) Then
				Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
				RaiseEvent checkAttestationKeyCompleted(Me, New checkAttestationKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
			End If
		End Sub
		
		''' <summary>
		''' Cancels the pending Async call started with the same userState. Its completed event then
		''' reports Cancelled, and reading Result throws.
		''' </summary>
		Public Shadows Sub CancelAsync(ByVal userState As Object)
			MyBase.CancelAsync(userState)
		End Sub
		
		''' <summary>
		''' Returns True only for the host localhost, in any letter case, on a port of 1024 or
		''' above. Port 8080 gives True, while the default port 80 or another host gives False.
		''' Nothing or an empty string gives False.
		''' </summary>
		Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
			If ((url Is Nothing)  _
						OrElse (url Is String.Empty)) Then
				Return false
			End If
			' Throws UriFormatException for a string that is not an absolute URI, which would
			' surface from the constructor or the Url setter.
			Dim wsUri As System.Uri = New System.Uri(url)
			If ((wsUri.Port >= 1024)  _
						AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
				Return true
			End If
			Return false
		End Function
	End Class
	
	''' <summary>
	''' Reply record for getAttestationKey. Its XmlType namespace must match the service's namespace
	''' for the fields to be filled on deserialization.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.18060"),  _
	 System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/login/attestation")>  _
	Public Class Account
		
		Private attestationKeyField As String
		
		Private errorCodeField As String
		
		Public Property AttestationKey() As String
			Get
				Return Me.attestationKeyField
			End Get
			Set
				Me.attestationKeyField = value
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
	
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class getAttestationKeyCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs
		
		Private results() As Object
		
		''' <summary>
		''' Same completed-args pattern as the SmartUpdate classes: Result throws on error or
		''' cancellation, then casts the first element.
		''' </summary>
		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub
		
		Public ReadOnly Property Result() As Account
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),Account)
			End Get
		End Property
	End Class
	
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class checkAttestationKeyCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs
		
		Private results() As Object
		
		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub
		
		Public ReadOnly Property Result() As String
			Get
				' Throws if the call failed or was cancelled. Otherwise it casts the first
				' element, and a Nothing element comes back as Nothing.
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),String)
			End Get
		End Property
	End Class
End Namespace

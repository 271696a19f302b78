' Holds the data shapes and completion results for a SOAP exchange about login, update checks,
' news and downloads. ContextData is the main record: login and office fields plus four nested
' records, ResultData for outcome, LocalData, WebData and FTPData for settings. The result types
' pair a ResultData with a DataSet, and one also adds an HTML path. Each *CompletedEventArgs class
' wraps the raw result array from an asynchronous call, and its Result property throws first if
' the call failed or was cancelled. Only then does it cast the first element to that operation's
' return type.
Imports System
Imports System.ComponentModel
Imports Infragistics.Win.Misc
Imports BFupProLib
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Management
Imports System.Data

Namespace SmartUpdate

	''' <summary>
	''' Plain XML-serializable record with an implicit parameterless constructor and public
	''' read/write properties, which XmlSerializer needs. Element names come from the property names
	''' and the XmlType namespace, so renaming a property or changing the namespace changes what is
	''' read and written. None of the setters validate, so Nothing and empty strings pass through
	''' unchanged.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class ContextData

		''' <summary>
		''' The nested records start as Nothing and are only filled by a setter or by
		''' deserialization, so ResultData, Local, Web and FTP must be null-checked before their
		''' members are read.
		''' </summary>
		Private resultDataField As ResultData

		Private loginIDField As String

		Private officeNameField As String

		Private passwordField As String

		Private localField As LocalData

		Private webField As WebData

		Private fTPField As FTPData

		Public Property ResultData() As ResultData
			Get
				Return Me.resultDataField
			End Get
			Set
				Me.resultDataField = value
			End Set
		End Property

		Public Property LoginID() As String
			Get
				Return Me.loginIDField
			End Get
			Set
				Me.loginIDField = value
			End Set
		End Property

		Public Property OfficeName() As String
			Get
				Return Me.officeNameField
			End Get
			Set
				Me.officeNameField = value
			End Set
		End Property

		Public Property Password() As String
			Get
				Return Me.passwordField
			End Get
			Set
				Me.passwordField = value
			End Set
		End Property

		Public Property Local() As LocalData
			Get
				Return Me.localField
			End Get
			Set
				Me.localField = value
			End Set
		End Property

		Public Property Web() As WebData
			Get
				Return Me.webField
			End Get
			Set
				Me.webField = value
			End Set
		End Property

		Public Property FTP() As FTPData
			Get
				Return Me.fTPField
			End Get
			Set
				Me.fTPField = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Outcome record shared by ContextData and both DataSet results. A new instance has IsSuccess
	''' False and both strings Nothing, so an unset result reads as a failure with no code or
	''' message.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230")>  _
	Public Class ResultData

		Private isSuccessField As Boolean

		Private errCodeField As String

		Private errMessageField As String

		Public Property IsSuccess() As Boolean
			Get
				Return Me.isSuccessField
			End Get
			Set
				Me.isSuccessField = value
			End Set
		End Property

		Public Property ErrCode() As String
			Get
				Return Me.errCodeField
			End Get
			Set
				Me.errCodeField = value
			End Set
		End Property

		Public Property ErrMessage() As String
			Get
				Return Me.errMessageField
			End Get
			Set
				Me.errMessageField = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Same as ResultDataSet plus an HTML path string. It is the result type of
	''' GetNewsInfoCloudCompletedEventArgs.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class ResultDataSetCloud

		Private resultDataField As ResultData

		''' <summary>
		''' The DataSet is written and read through its own XML support as schema plus rows. Its
		''' tables and columns therefore come from the other side at run time, not from this class.
		''' </summary>
		Private dsField As System.Data.DataSet

		Private hTMLPathField As String

		Public Property ResultData() As ResultData
			Get
				Return Me.resultDataField
			End Get
			Set
				Me.resultDataField = value
			End Set
		End Property

		Public Property Ds() As System.Data.DataSet
			Get
				Return Me.dsField
			End Get
			Set
				Me.dsField = value
			End Set
		End Property

		Public Property HTMLPath() As String
			Get
				Return Me.hTMLPathField
			End Get
			Set
				Me.hTMLPathField = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Outcome plus a DataSet. Five of the completion classes below return this type:
	''' GetWindowContext, GetWindowContextCloud, HasUpdate, GetNewsInfo and GetDownloadInfo.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
	Public Class ResultDataSet

		Private resultDataField As ResultData

		Private dsField As System.Data.DataSet

		Public Property ResultData() As ResultData
			Get
				Return Me.resultDataField
			End Get
			Set
				Me.resultDataField = value
			End Set
		End Property

		Public Property Ds() As System.Data.DataSet
			Get
				Return Me.dsField
			End Get
			Set
				Me.dsField = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Settings record. Both Integer fields default to 0 and the strings to Nothing when a value is
	''' not present in the XML.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
	Public Class FTPData

		Private fTPPathField As String

		Private userIDField As String

		Private passwordField As String

		Private bufferField As Integer

		Private autoDownloadSleepTimeField As Integer

		Public Property FTPPath() As String
			Get
				Return Me.fTPPathField
			End Get
			Set
				Me.fTPPathField = value
			End Set
		End Property

		Public Property UserID() As String
			Get
				Return Me.userIDField
			End Get
			Set
				Me.userIDField = value
			End Set
		End Property

		Public Property Password() As String
			Get
				Return Me.passwordField
			End Get
			Set
				Me.passwordField = value
			End Set
		End Property

		''' <summary>
		''' The lower-case property name is what the serializer matches, so changing its case
		''' changes the element it reads and writes.
		''' </summary>
		Public Property buffer() As Integer
			Get
				Return Me.bufferField
			End Get
			Set
				Me.bufferField = value
			End Set
		End Property

		Public Property AutoDownloadSleepTime() As Integer
			Get
				Return Me.autoDownloadSleepTimeField
			End Get
			Set
				Me.autoDownloadSleepTimeField = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Two string settings, both Nothing until set.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
	Public Class WebData

		Private hTMLPathField As String

		Private authTicketField As String

		Public Property HTMLPath() As String
			Get
				Return Me.hTMLPathField
			End Get
			Set
				Me.hTMLPathField = value
			End Set
		End Property

		Public Property AuthTicket() As String
			Get
				Return Me.authTicketField
			End Get
			Set
				Me.authTicketField = value
			End Set
		End Property
	End Class

	''' <summary>
	''' A single flag, which is False when not set.
	''' </summary>
	<System.SerializableAttribute(),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34230"),  _
	 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
	Public Class LocalData

		Private testModeField As Boolean

		Public Property TestMode() As Boolean
			Get
				Return Me.testModeField
			End Get
			Set
				Me.testModeField = value
			End Set
		End Property
	End Class

	''' <summary>
	''' Completion data for one asynchronous call. The base class carries Error, Cancelled and
	''' UserState. Reading Result calls RaiseExceptionIfNecessary, which throws when Error is set or
	''' the call was cancelled, so check those first if no exception is wanted. Every class below
	''' repeats this pattern and differs only in the Result type.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
	Public Class IsConnectCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		''' <summary>
		''' The Friend constructor limits creation to this assembly. The array reference is stored
		''' as given, not copied.
		''' </summary>
		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultData
			Get
				Me.RaiseExceptionIfNecessary
				' Needs at least one element. An empty array throws IndexOutOfRangeException, and
				' an element of another type throws InvalidCastException. A Nothing element comes
				' back as Nothing.
				Return CType(Me.results(0),ResultData)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern. It is the one class here whose result is a full ContextData rather than an
	''' outcome or DataSet.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class LoginCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ContextData
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ContextData)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultData outcome.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class LogoutCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultData
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultData)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultData outcome.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class ChangePasswordCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultData
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultData)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultData outcome.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class SuccessDownloadCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultData
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultData)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultData outcome.
	''' </summary>
	<System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
	Public Class SetDownloadLogCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultData
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultData)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultDataSet.
	''' </summary>
	<System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class GetWindowContextCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultDataSet
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultDataSet)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultDataSet like the non-Cloud variant, not a
	''' ResultDataSetCloud.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class GetWindowContextCloudCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultDataSet
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultDataSet)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultDataSet.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class HasUpdateCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultDataSet
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultDataSet)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultDataSet.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class GetNewsInfoCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultDataSet
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultDataSet)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern. Unlike GetNewsInfo, its result is the ResultDataSetCloud that also carries an
	''' HTML path.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class GetNewsInfoCloudCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultDataSetCloud
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultDataSetCloud)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, returning a ResultDataSet.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Diagnostics.DebuggerStepThroughAttribute()>  _
	Public Class GetDownloadInfoCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As ResultDataSet
			Get
				Me.RaiseExceptionIfNecessary
				Return CType(Me.results(0),ResultDataSet)
			End Get
		End Property
	End Class

	''' <summary>
	''' Same pattern, but the result is a value type.
	''' </summary>
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440"),  _
	 System.ComponentModel.DesignerCategoryAttribute("code")>  _
	Public Class getMaxByteCompletedEventArgs
		Inherits System.ComponentModel.AsyncCompletedEventArgs

		Private results() As Object

		Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
			MyBase.New(exception, cancelled, userState)
			Me.results = results
		End Sub

		Public ReadOnly Property Result() As Long
			Get
				Me.RaiseExceptionIfNecessary
				' Converting a Nothing element to Long yields 0 rather than throwing, so a missing
				' value cannot be told apart from a real zero.
				Return CType(Me.results(0),Long)
			End Get
		End Property
	End Class
End Namespace

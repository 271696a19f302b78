' Holds the typed results of asynchronous web service calls, plus one XML-serialized payload type,
' Capacity. Each CompletedEventArgs class inherits AsyncCompletedEventArgs. Its constructor takes
' the raw Object array of returned values along with the error, the cancellation flag and the user
' state. Its Result property returns the first array element cast to one fixed type. Reading
' Result first calls RaiseExceptionIfNecessary, so a failed or cancelled call shows up as an
' exception when Result is read, not as a Nothing value. Every event-args constructor is Friend,
' so only code in this assembly can build these objects.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace HirobaWebService
    
    ''' <summary>
    ''' XmlType puts this type in the service's XML namespace so XmlSerializer can match it to
    ''' response elements, and Serializable also allows binary serialization of the private fields.
    ''' Capacity adds two 64-bit counters to whatever ResponseBase carries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class Capacity
        Inherits ResponseBase
        
        ''' <summary>
        ''' Backing field for Max_Size. If the element is missing from the XML, the serializer never
        ''' calls the setter, so the value stays at the Long default of 0.
        ''' </summary>
        Private max_SizeField As Long
        
        ''' <summary>
        ''' Backing field for Used_Size. Nothing here ties it to max_SizeField, so a response with
        ''' Used_Size greater than Max_Size is stored exactly as received.
        ''' </summary>
        Private used_SizeField As Long
        
        ''' <summary>
        ''' XmlSerializer reads and writes this public property pair, not the field, and uses the
        ''' property name as the element name. A Long holds values past the Integer limit:
        ''' 5,000,000,000 fits here, while Integer stops at 2,147,483,647.
        ''' </summary>
        Public Property Max_Size() As Long
            Get
                Return Me.max_SizeField
            End Get
            Set
                ' There is no range check, so negative values are accepted and serialized back
                ' unchanged.
                Me.max_SizeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Works the same way as Max_Size. Renaming either property changes the element name the
        ''' serializer expects, and incoming values would then silently stay 0.
        ''' </summary>
        Public Property Used_Size() As Long
            Get
                Return Me.used_SizeField
            End Get
            Set
                Me.used_SizeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Reports completion of the call whose Result is an Account. The structure set out here is the
    ''' same in every event-args class below; only the Result type changes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Login_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw return values exactly as handed to the constructor. Only element 0 is ever read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Exception, cancelled and userState go to the base class, which exposes them as Error,
        ''' Cancelled and UserState. The results array is kept by reference, so later changes to
        ''' that same array show through Result.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The order matters: the check runs before the index and cast. A failed call therefore
        ''' throws TargetInvocationException wrapping Error, and a cancelled one throws
        ''' InvalidOperationException, before the array is touched at all.
        ''' </summary>
        Public ReadOnly Property Result() As Account
            Get
                Me.RaiseExceptionIfNecessary
                ' CType from Object behaves as follows: a Nothing element returns Nothing, and an
                ' element of another type throws InvalidCastException. A Nothing array throws
                ' NullReferenceException, and an empty array throws IndexOutOfRangeException.
                Return CType(Me.results(0),Account)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result here is the Capacity class defined above. After a successful call, Max_Size and
    ''' Used_Size are read from the returned object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUsedSpace_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Capacity
            Get
                ' Reading Result for a failed call throws, so check Error or Cancelled first if a
                ' handler must not throw.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Capacity)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern, with Result typed as FolderList.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFolderList_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FolderList
            Get
                Me.RaiseExceptionIfNecessary
                ' When the returned element is Nothing, this returns Nothing without an exception.
                ' Callers must test for it separately from Error.
                Return CType(Me.results(0),FolderList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern, with Result typed as FileList.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFileList_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FileList
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast reads only index 0, so any extra elements in results are ignored.
                Return CType(Me.results(0),FileList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern, with Result typed as FileRegistResponse.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Register_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FileRegistResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' Result can be read any number of times. Each read repeats the error check and
                ' the cast on the same stored element.
                Return CType(Me.results(0),FileRegistResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is FileDownloadResponse, the same type that Restore_V2_LCompletedEventArgs returns,
    ''' so code that consumes the payload can serve both.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Restore_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FileDownloadResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The error check comes first here as well. A cancelled call throws even if the
                ' creator placed a value in results.
                Return CType(Me.results(0),FileDownloadResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is DeleteFileResponse, which DeleteFile_V2_LCompletedEventArgs returns too.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteFile_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteFileResponse
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast targets DeleteFileResponse exactly as declared, so a differently typed
                ' element fails with InvalidCastException.
                Return CType(Me.results(0),DeleteFileResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is DeleteFTPFileResponse, which DeleteFileFTP_V2_LCompletedEventArgs also returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteFileFTP_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteFTPFileResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteFTPFileResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern, with Result typed as Information.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetInformation_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Information
            Get
                Me.RaiseExceptionIfNecessary
                ' UserState, from the base class, can be read without triggering the error check.
                ' Only Result runs RaiseExceptionIfNecessary.
                Return CType(Me.results(0),Information)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is AccountEx rather than the Account used by Login_LCompletedEventArgs. Because the
    ''' two event-args classes are distinct types, a handler is declared for one or the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Login_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AccountEx
            Get
                Me.RaiseExceptionIfNecessary
                ' Same check-then-cast order as every other Result getter in this file.
                Return CType(Me.results(0),AccountEx)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is CapacityEx, not the Capacity class defined in this file. Code written against
    ''' Capacity's Max_Size and Used_Size does not apply to it directly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUsedSpace_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result for a cancelled call throws InvalidOperationException, not a null
        ''' reference.
        ''' </summary>
        Public ReadOnly Property Result() As CapacityEx
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CapacityEx)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is FolderListEx, the counterpart of FolderList used by
    ''' GetFolderList_LCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFolderList_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FolderListEx
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),FolderListEx)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is FileListEx, the same type that CheckFileForPublishUrl_V2_LCompletedEventArgs
    ''' returns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetFileList_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FileListEx
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),FileListEx)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is FileRegistResponseEx, paired with FileRegistResponse in
    ''' Register_LCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Register_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FileRegistResponseEx
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast is to FileRegistResponseEx, so the creator must place that type at
                ' index 0 for Result to succeed.
                Return CType(Me.results(0),FileRegistResponseEx)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns the same FileDownloadResponse type as Restore_LCompletedEventArgs. The two classes
    ''' differ only in name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Restore_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FileDownloadResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),FileDownloadResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns the same DeleteFileResponse type as DeleteFile_LCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteFile_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteFileResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteFileResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns the same DeleteFTPFileResponse type as DeleteFileFTP_LCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeleteFileFTP_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteFTPFileResponse
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteFTPFileResponse)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is Customer. No other event-args class in this file uses that type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetCustomer_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Customer
            Get
                ' As in the other classes, Error takes precedence over Cancelled when both are
                ' set, because RaiseExceptionIfNecessary checks Error first.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Customer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is FileListEx, the same type as GetFileList_V2_LCompletedEventArgs, so one routine
    ''' can process the payload of either call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CheckFileForPublishUrl_V2_LCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As FileListEx
            Get
                Me.RaiseExceptionIfNecessary
                ' This is the last Result getter in the file. Like the others, it returns only
                ' element 0 of the stored array after the error and cancellation check.
                Return CType(Me.results(0),FileListEx)
            End Get
        End Property
    End Class
    
End Namespace

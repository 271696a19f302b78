' Defines the data objects that an XML web service client sends and receives. Request classes are
' filled by the caller and serialized as they stand. Response classes are filled by XmlSerializer
' from the reply and all derive from the abstract ResponseBase, which carries the status members
' (Method, MessageType, MessageCode, Message, MessageDate). List responses wrap arrays of detail
' objects, and most shapes exist in a plain form and a separate "Ex" form with extra members. No
' member holds logic: every property only reads or writes its private backing field, so every code
' value comes from the XML and not from this code.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace HirobaWebService
    
    ''' <summary>
    ''' Account response with five members of its own (Ticket, MemberName, FtpInfo, InternalId,
    ''' Timeout) on top of the status members from ResponseBase. AccountEx repeats these five and
    ''' adds three more, but it derives from ResponseBase directly and not from Account. An
    ''' AccountEx therefore cannot be cast to Account or passed where an Account is expected, and
    ''' code reading one shape must be written again for the other.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice"),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Account
        Inherits ResponseBase
        
        ''' <summary>
        ''' Ticket is an opaque String in this class; nothing here checks, trims or parses it.
        ''' FileRegistRequest, FileRegistRequestEx, FileSearchRequest and FileSearchRequestEx each
        ''' declare a String Ticket, so the value moves between them without conversion.
        ''' </summary>
        Private ticketField As String
        
        Private memberNameField As String
        
        ''' <summary>
        ''' FtpInfo is held as one String. Any structure inside it is not split or checked by this
        ''' class.
        ''' </summary>
        Private ftpInfoField As String
        
        ''' <summary>
        ''' InternalId is kept as text, so a value with leading zeros keeps them. Compare it as a
        ''' string, not as a number.
        ''' </summary>
        Private internalIdField As String
        
        ''' <summary>
        ''' Timeout has no unit or range in this class. When the Timeout element is missing from the
        ''' XML the field keeps its default of 0, which cannot be told apart from an explicit 0.
        ''' </summary>
        Private timeoutField As Integer
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                ' This getter and every other accessor in the file only return or store the
                ' backing field. Nothing validates, copies, trims or raises change notifications,
                ' so Nothing and empty strings pass straight through.
                Return Me.ticketField
            End Get
            Set
                ' If Ticket is Nothing when the object is serialized, XmlSerializer leaves the
                ' Ticket element out instead of writing an empty one, because reference members
                ' are not nullable elements by default.
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MemberName() As String
            Get
                Return Me.memberNameField
            End Get
            Set
                Me.memberNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FtpInfo() As String
            Get
                Return Me.ftpInfoField
            End Get
            Set
                Me.ftpInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InternalId() As String
            Get
                Return Me.internalIdField
            End Get
            Set
                Me.internalIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Timeout() As Integer
            Get
                Return Me.timeoutField
            End Get
            Set
                Me.timeoutField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Capacity)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderList)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderDetail)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileList)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileDetail)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileRegistResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileDownloadResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteFileResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileDetailEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Information)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AccountEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CapacityEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderListEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FolderDetailEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileListEx)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Account)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Customer)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DeleteFTPFileResponse)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(FileRegistResponseEx)),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public MustInherit Class ResponseBase
        
        ''' <summary>
        ''' Abstract base of every response type. Because it is MustInherit, the serializer cannot
        ''' create it. XML in a position typed as ResponseBase must name a concrete class through
        ''' xsi:type, and the XmlInclude list on the class is what lets the serializer map those
        ''' names to the 19 listed types. A new response class that may arrive in such a position
        ''' must be added to that list. This field and the next two look like constants but are
        ''' ordinary serialized data.
        ''' </summary>
        Private mESSAGE_TYPE_NORMALField As Integer
        
        ''' <summary>
        ''' Starts at 0 in a new object and changes only through deserialization or an explicit
        ''' assignment. Nothing in this file sets it.
        ''' </summary>
        Private mESSAGE_TYPE_ERRORField As Integer
        
        ''' <summary>
        ''' A new instance has all three MESSAGE_TYPE_* members at 0. They are only meaningful when
        ''' read from the same response object as the MessageType being tested.
        ''' </summary>
        Private mESSAGE_TYPE_EXCEPTIONField As Integer
        
        ''' <summary>
        ''' SerializableAttribute makes runtime serialization store these private fields under their
        ''' own names, while XmlSerializer uses the public property names. Renaming a field changes
        ''' only the runtime format. Renaming a property changes the XML element name and so the
        ''' wire format.
        ''' </summary>
        Private methodField As String
        
        ''' <summary>
        ''' To find the outcome, match this value against the MESSAGE_TYPE_* members of the same
        ''' object. Example: a reply with MESSAGE_TYPE_NORMAL=0, MESSAGE_TYPE_ERROR=1,
        ''' MESSAGE_TYPE_EXCEPTION=2 and MessageType=1 selects the error branch. If a reply leaves
        ''' out all four elements, every one reads 0, MessageType equals all three codes, and the
        ''' order of the caller's checks decides which branch runs.
        ''' </summary>
        Private messageTypeField As Integer
        
        ''' <summary>
        ''' MessageCode is a String, so a code such as "007" keeps its leading zeros. Compare it as
        ''' text.
        ''' </summary>
        Private messageCodeField As String
        
        ''' <summary>
        ''' Message text is passed through unchanged. No localisation or formatting is applied here.
        ''' </summary>
        Private messageField As String
        
        ''' <summary>
        ''' The date travels as plain text with no DateTime conversion. Its format is whatever the
        ''' sender wrote, and parsing it is left to the caller.
        ''' </summary>
        Private messageDateField As String
        
        '''<remarks/>
        Public Property MESSAGE_TYPE_NORMAL() As Integer
            Get
                ' Returns whatever the last deserialization or assignment stored. No fixed value
                ' is built in.
                Return Me.mESSAGE_TYPE_NORMALField
            End Get
            Set
                Me.mESSAGE_TYPE_NORMALField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MESSAGE_TYPE_ERROR() As Integer
            Get
                Return Me.mESSAGE_TYPE_ERRORField
            End Get
            Set
                Me.mESSAGE_TYPE_ERRORField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MESSAGE_TYPE_EXCEPTION() As Integer
            Get
                Return Me.mESSAGE_TYPE_EXCEPTIONField
            End Get
            Set
                Me.mESSAGE_TYPE_EXCEPTIONField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Method() As String
            Get
                ' Method is free-form text. No list of allowed names is enforced here.
                Return Me.methodField
            End Get
            Set
                Me.methodField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageType() As Integer
            Get
                ' MessageType is an Integer, so a reply always yields a number. If the element is
                ' absent the number is 0, never Nothing.
                Return Me.messageTypeField
            End Get
            Set
                Me.messageTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageCode() As String
            Get
                Return Me.messageCodeField
            End Get
            Set
                Me.messageCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MessageDate() As String
            Get
                Return Me.messageDateField
            End Get
            Set
                ' Like every setter in this file, this stores the value without checking its
                ' format.
                Me.messageDateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistRequestEx
        
        ''' <summary>
        ''' Request for registering a file. Unlike the response types it does not derive from
        ''' ResponseBase, so it has no status members. It has the same twelve members, with the same
        ''' types, as FileRegistRequest, but the two are separate types with separate XML type names
        ''' and cannot be assigned to each other. The three REGIST_MODE_* members are serialized
        ''' data like any other member, and a new request holds 0 in each.
        ''' </summary>
        Private rEGIST_MODE_CANCELField As Integer
        
        ''' <summary>
        ''' Written to the XML like any other Integer member. Value-type members are always emitted,
        ''' so a request sends this element even when it was never set.
        ''' </summary>
        Private rEGIST_MODE_OVERWRITEField As Integer
        
        Private rEGIST_MODE_COEXISTField As Integer
        
        ''' <summary>
        ''' Taken as given. No check here confirms that the ticket is present before the request is
        ''' sent.
        ''' </summary>
        Private ticketField As String
        
        ''' <summary>
        ''' RegistMode accepts any Integer; the setter does not compare it with the REGIST_MODE_*
        ''' members. Example: on a new request all three REGIST_MODE_* members read 0, so RegistMode
        ''' = req.REGIST_MODE_COEXIST stores 0, the same value the other two modes hold, unless
        ''' those members were assigned first.
        ''' </summary>
        Private registModeField As Integer
        
        ''' <summary>
        ''' FolderID is a String and is never parsed here. The folder records in this file expose
        ''' FolderID as a String too, so their IDs can be copied into it directly.
        ''' </summary>
        Private folderIDField As String
        
        Private fileTitleField As String
        
        ''' <summary>
        ''' The brackets around Comment in the property declaration are only VB escaping. The
        ''' member, and the XML element the serializer writes, are named Comment.
        ''' </summary>
        Private commentField As String
        
        ''' <summary>
        ''' FileName and FileNameFTP are two independent strings. Nothing here derives one from the
        ''' other or checks that they match, so the caller must fill both.
        ''' </summary>
        Private fileNameField As String
        
        Private fileNameFTPField As String
        
        ''' <summary>
        ''' RegisterName is sent as text. No length or character rules are applied here.
        ''' </summary>
        Private registerNameField As String
        
        ''' <summary>
        ''' TimeStamp is text rather than DateTime. The caller chooses its format, and serialization
        ''' performs no time-zone or culture conversion.
        ''' </summary>
        Private timeStampField As String
        
        '''<remarks/>
        Public Property REGIST_MODE_CANCEL() As Integer
            Get
                Return Me.rEGIST_MODE_CANCELField
            End Get
            Set
                ' Assigning REGIST_MODE_CANCEL changes only what is sent in that element. It does
                ' not change RegistMode or either of the other mode members.
                Me.rEGIST_MODE_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_OVERWRITE() As Integer
            Get
                Return Me.rEGIST_MODE_OVERWRITEField
            End Get
            Set
                Me.rEGIST_MODE_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_COEXIST() As Integer
            Get
                Return Me.rEGIST_MODE_COEXISTField
            End Get
            Set
                Me.rEGIST_MODE_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegistMode() As Integer
            Get
                Return Me.registModeField
            End Get
            Set
                ' Stores the mode number exactly as given, including negative or out-of-range
                ' numbers.
                Me.registModeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property [Comment]() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileNameFTP() As String
            Get
                Return Me.fileNameFTPField
            End Get
            Set
                Me.fileNameFTPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TimeStamp() As String
            Get
                Return Me.timeStampField
            End Get
            Set
                Me.timeStampField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileSearchRequestEx
        
        ''' <summary>
        ''' Search request with a ticket, a folder ID and a folder kind. It does not derive from
        ''' FileSearchRequest, so code that fills one must also fill the other separately. A new
        ''' instance holds Nothing in all three members, and members left as Nothing are omitted
        ''' from the XML.
        ''' </summary>
        Private ticketField As String
        
        Private folderIDField As String
        
        ''' <summary>
        ''' FolderKbn is a String here, while FolderDetail and FolderDetailEx expose FolderKbn as an
        ''' Integer. Moving a folder record's kind into this request needs an explicit conversion;
        ''' for example, CStr(3) gives "3".
        ''' </summary>
        Private folderKbnField As String
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderKbn() As String
            Get
                Return Me.folderKbnField
            End Get
            Set
                ' The value is not checked against the FOLDER_KBN_* members of the folder records.
                ' Any text is accepted.
                Me.folderKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistRequest
        
        ''' <summary>
        ''' Has the same members, names and types as FileRegistRequestEx under a different type
        ''' name, so the two types produce differently named XML types. The rules stated for that
        ''' class apply here: the REGIST_MODE_* members start at 0, and nothing links them to
        ''' RegistMode.
        ''' </summary>
        Private rEGIST_MODE_CANCELField As Integer
        
        Private rEGIST_MODE_OVERWRITEField As Integer
        
        Private rEGIST_MODE_COEXISTField As Integer
        
        Private ticketField As String
        
        ''' <summary>
        ''' No default mode is chosen. A request built without setting RegistMode sends 0, because
        ''' Integer members are always serialized.
        ''' </summary>
        Private registModeField As Integer
        
        Private folderIDField As String
        
        Private fileTitleField As String
        
        Private commentField As String
        
        Private fileNameField As String
        
        ''' <summary>
        ''' Like FileNameFTP below, this String is not checked or derived from the other name. A
        ''' request with one set and the other Nothing simply omits the missing element.
        ''' </summary>
        Private fileNameFTPField As String
        
        Private registerNameField As String
        
        ''' <summary>
        ''' Same rule as the Ex request: the timestamp is opaque text whose format is chosen by the
        ''' caller.
        ''' </summary>
        Private timeStampField As String
        
        '''<remarks/>
        Public Property REGIST_MODE_CANCEL() As Integer
            Get
                Return Me.rEGIST_MODE_CANCELField
            End Get
            Set
                Me.rEGIST_MODE_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_OVERWRITE() As Integer
            Get
                Return Me.rEGIST_MODE_OVERWRITEField
            End Get
            Set
                Me.rEGIST_MODE_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property REGIST_MODE_COEXIST() As Integer
            Get
                Return Me.rEGIST_MODE_COEXISTField
            End Get
            Set
                Me.rEGIST_MODE_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegistMode() As Integer
            Get
                Return Me.registModeField
            End Get
            Set
                Me.registModeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property [Comment]() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileNameFTP() As String
            Get
                Return Me.fileNameFTPField
            End Get
            Set
                Me.fileNameFTPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TimeStamp() As String
            Get
                Return Me.timeStampField
            End Get
            Set
                Me.timeStampField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileSearchRequest
        
        ''' <summary>
        ''' The smallest request, with only Ticket and FolderID. Both start as Nothing in a new
        ''' instance, and a member still Nothing at send time is left out of the XML rather than
        ''' sent empty.
        ''' </summary>
        Private ticketField As String
        
        ''' <summary>
        ''' Any string is accepted. The folder ID is not checked against any folder list here.
        ''' </summary>
        Private folderIDField As String
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class Customer
        Inherits ResponseBase
        
        ''' <summary>
        ''' Customer response that carries a name and a library folder ID in addition to the
        ''' inherited status members.
        ''' </summary>
        Private customerNameField As String
        
        ''' <summary>
        ''' CustomerLibFolderId is a String, the same type as the FolderID members of the request
        ''' classes, so it can be passed to them without conversion.
        ''' </summary>
        Private customerLibFolderIdField As String
        
        '''<remarks/>
        Public Property CustomerName() As String
            Get
                Return Me.customerNameField
            End Get
            Set
                Me.customerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerLibFolderId() As String
            Get
                Return Me.customerLibFolderIdField
            End Get
            Set
                Me.customerLibFolderIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistResponseEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' Outcome of a file registration. Result holds the outcome, and the six RESULT_* members
        ''' hold the codes to compare it with; like every code member in this file, they come from
        ''' the reply and are not constants. Compared with FileRegistResponse, this class adds
        ''' CustomerId and FoldKbn.
        ''' </summary>
        Private rESULT_CANCELField As Integer
        
        Private rESULT_OVERWRITEField As Integer
        
        Private rESULT_COEXISTField As Integer
        
        ''' <summary>
        ''' This code name describes two steps, but it is still a single Integer. Result holds
        ''' exactly one code, not a combination of flags.
        ''' </summary>
        Private rESULT_OVERWRITE_THEN_COEXISTField As Integer
        
        Private rESULT_NOFILEField As Integer
        
        Private rESULT_COEXIST_THEN_DELETEDField As Integer
        
        ''' <summary>
        ''' Matched against the six RESULT_* members of the same object. Example: with
        ''' RESULT_OVERWRITE=1 and RESULT_OVERWRITE_THEN_COEXIST=3 in the reply, a Result of 3
        ''' matches only the latter. If a reply leaves the codes out, all six read 0, so a Result of
        ''' 0 matches every one of them.
        ''' </summary>
        Private resultField As Integer
        
        ''' <summary>
        ''' FileID stays Nothing when the reply has no FileID element. Check it before using it as
        ''' an identifier.
        ''' </summary>
        Private fileIDField As String
        
        ''' <summary>
        ''' CustomerId is kept as text. No lookup or check against a customer record happens here.
        ''' </summary>
        Private customerIdField As String
        
        ''' <summary>
        ''' FoldKbn is a String, unlike the Integer FolderKbn of FolderDetailEx. Compare it as text
        ''' or convert it first.
        ''' </summary>
        Private foldKbnField As String
        
        '''<remarks/>
        Public Property RESULT_CANCEL() As Integer
            Get
                Return Me.rESULT_CANCELField
            End Get
            Set
                Me.rESULT_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE() As Integer
            Get
                Return Me.rESULT_OVERWRITEField
            End Get
            Set
                Me.rESULT_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST() As Integer
            Get
                Return Me.rESULT_COEXISTField
            End Get
            Set
                Me.rESULT_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE_THEN_COEXIST() As Integer
            Get
                Return Me.rESULT_OVERWRITE_THEN_COEXISTField
            End Get
            Set
                Me.rESULT_OVERWRITE_THEN_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_NOFILE() As Integer
            Get
                Return Me.rESULT_NOFILEField
            End Get
            Set
                Me.rESULT_NOFILEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST_THEN_DELETED() As Integer
            Get
                Return Me.rESULT_COEXIST_THEN_DELETEDField
            End Get
            Set
                Me.rESULT_COEXIST_THEN_DELETEDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Result() As Integer
            Get
                ' Returns the stored outcome code, which is 0 when the reply carried no Result
                ' element.
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerId() As String
            Get
                Return Me.customerIdField
            End Get
            Set
                Me.customerIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FoldKbn() As String
            Get
                Return Me.foldKbnField
            End Get
            Set
                Me.foldKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileDetailEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' Per-file record, returned alone and as the element type of FileListEx.FileDetails.
        ''' Because it derives from ResponseBase, every entry in a list carries its own status
        ''' members, separate from those of the list object. Compared with FileDetail, this class
        ''' adds two customer box IDs and PublishUrlFlg.
        ''' </summary>
        Private pUBLIC_KBN_PRIVATEField As Integer
        
        ''' <summary>
        ''' Together with PUBLIC_KBN_PRIVATE, this is the value PublicKbn is compared against. Both
        ''' are read from the same reply and start at 0 in a new object.
        ''' </summary>
        Private pUBLIC_KBN_PUBLICField As Integer
        
        Private fileIDField As String
        
        Private fileTitleField As String
        
        Private fileNameField As String
        
        ''' <summary>
        ''' A value equal to neither PUBLIC_KBN_* member is stored without complaint. Callers that
        ''' branch on it need a fallback case.
        ''' </summary>
        Private publicKbnField As Integer
        
        Private commentField As String
        
        Private registerNameField As String
        
        ''' <summary>
        ''' FileSize is a Long, so sizes above Integer.MaxValue (2,147,483,647) fit; for example,
        ''' 3,000,000,000 is stored intact. The unit is not stated in this class.
        ''' </summary>
        Private fileSizeField As Long
        
        ''' <summary>
        ''' The update date is text, with no DateTime parsing. Sorting the records by this member
        ''' sorts them as strings, which matches date order only if the sender uses a fixed,
        ''' zero-padded format.
        ''' </summary>
        Private date_UpdateField As String
        
        ''' <summary>
        ''' CustomerBoxOfficeId and CustomerBoxCustomerId are independent strings. Either can be
        ''' Nothing when the reply leaves it out.
        ''' </summary>
        Private customerBoxOfficeIdField As String
        
        Private customerBoxCustomerIdField As String
        
        ''' <summary>
        ''' Boolean defaults to False, so a reply that leaves out PublishUrlFlg reads the same as
        ''' one that sends false.
        ''' </summary>
        Private publishUrlFlgField As Boolean
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PRIVATE() As Integer
            Get
                Return Me.pUBLIC_KBN_PRIVATEField
            End Get
            Set
                Me.pUBLIC_KBN_PRIVATEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PUBLIC() As Integer
            Get
                Return Me.pUBLIC_KBN_PUBLICField
            End Get
            Set
                Me.pUBLIC_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PublicKbn() As Integer
            Get
                Return Me.publicKbnField
            End Get
            Set
                Me.publicKbnField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property [Comment]() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileSize() As Long
            Get
                ' Returns the stored Long as is. No conversion to another unit happens here.
                Return Me.fileSizeField
            End Get
            Set
                Me.fileSizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Date_Update() As String
            Get
                Return Me.date_UpdateField
            End Get
            Set
                Me.date_UpdateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBoxOfficeId() As String
            Get
                Return Me.customerBoxOfficeIdField
            End Get
            Set
                Me.customerBoxOfficeIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBoxCustomerId() As String
            Get
                Return Me.customerBoxCustomerIdField
            End Get
            Set
                Me.customerBoxCustomerIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PublishUrlFlg() As Boolean
            Get
                Return Me.publishUrlFlgField
            End Get
            Set
                Me.publishUrlFlgField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileListEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' Wraps an array of FileDetailEx. The getter returns the stored array itself, so changing
        ''' an element through it changes this object's contents. When the reply has no FileDetails
        ''' element, the array stays Nothing, so check for Nothing before looping over it.
        ''' </summary>
        Private fileDetailsField() As FileDetailEx
        
        '''<remarks/>
        Public Property FileDetails() As FileDetailEx()
            Get
                Return Me.fileDetailsField
            End Get
            Set
                ' Stores the reference it is given, so later changes to that array by the caller
                ' show through this property.
                Me.fileDetailsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderDetailEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' Folder record. FolderKbn is compared against the three FOLDER_KBN_* members that arrive
        ''' in the same object; all three start at 0 in a new instance.
        ''' </summary>
        Private fOLDER_KBN_OFFICEField As Integer
        
        Private fOLDER_KBN_PAPWINField As Integer
        
        Private fOLDER_KBN_PUBLICField As Integer
        
        Private folderIDField As String
        
        Private folderNameField As String
        
        ''' <summary>
        ''' FolderKbn is an Integer here but a String in FileSearchRequestEx. Passing this value
        ''' into a search request needs a conversion such as CStr.
        ''' </summary>
        Private folderKbnField As Integer
        
        '''<remarks/>
        Public Property FOLDER_KBN_OFFICE() As Integer
            Get
                Return Me.fOLDER_KBN_OFFICEField
            End Get
            Set
                Me.fOLDER_KBN_OFFICEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PAPWIN() As Integer
            Get
                Return Me.fOLDER_KBN_PAPWINField
            End Get
            Set
                Me.fOLDER_KBN_PAPWINField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PUBLIC() As Integer
            Get
                Return Me.fOLDER_KBN_PUBLICField
            End Get
            Set
                Me.fOLDER_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderName() As String
            Get
                ' FolderName is display text only. Identification goes through FolderID.
                Return Me.folderNameField
            End Get
            Set
                Me.folderNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderKbn() As Integer
            Get
                Return Me.folderKbnField
            End Get
            Set
                Me.folderKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderListEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' Wraps an array of FolderDetailEx entries. Each entry has its own status members. The
        ''' array is Nothing when the reply has no FolderDetails element, and the getter returns the
        ''' stored array itself, not a copy.
        ''' </summary>
        Private folderDetailsField() As FolderDetailEx
        
        '''<remarks/>
        Public Property FolderDetails() As FolderDetailEx()
            Get
                Return Me.folderDetailsField
            End Get
            Set
                Me.folderDetailsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class CapacityEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' Two pairs of Long figures, a general maximum and usage pair and a CustomerBox pair. Free
        ''' space is a subtraction left to the caller: a Max_Size of 1000 and a Used_Size of 250
        ''' give 750. Nothing here keeps a used figure at or below its maximum, so the difference
        ''' can come out negative.
        ''' </summary>
        Private max_SizeField As Long
        
        Private used_SizeField As Long
        
        ''' <summary>
        ''' The CustomerBox pair is independent of the general pair. No member here sums the pairs
        ''' or checks one against the other.
        ''' </summary>
        Private customerBox_Max_SizeField As Long
        
        Private customerBox_Used_SizeField As Long
        
        '''<remarks/>
        Public Property Max_Size() As Long
            Get
                ' Returns 0 when the reply left out Max_Size, so a percentage computed as
                ' Used_Size / Max_Size must guard against division by zero.
                Return Me.max_SizeField
            End Get
            Set
                Me.max_SizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Used_Size() As Long
            Get
                Return Me.used_SizeField
            End Get
            Set
                Me.used_SizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBox_Max_Size() As Long
            Get
                Return Me.customerBox_Max_SizeField
            End Get
            Set
                Me.customerBox_Max_SizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CustomerBox_Used_Size() As Long
            Get
                Return Me.customerBox_Used_SizeField
            End Get
            Set
                Me.customerBox_Used_SizeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class AccountEx
        Inherits ResponseBase
        
        ''' <summary>
        ''' The same five members as Account, plus GroupKbn, GroupId and MemberAuthFlg. It is a
        ''' separate type from Account, so each needs its own handling code.
        ''' </summary>
        Private ticketField As String
        
        Private memberNameField As String
        
        Private ftpInfoField As String
        
        Private internalIdField As String
        
        Private timeoutField As Integer
        
        ''' <summary>
        ''' GroupKbn is a String, not an Integer, so its values are compared as text.
        ''' </summary>
        Private groupKbnField As String
        
        Private groupIdField As String
        
        ''' <summary>
        ''' This flag is a String, not a Boolean. Its values are text, so compare them as strings;
        ''' no conversion to True or False happens here.
        ''' </summary>
        Private memberAuthFlgField As String
        
        '''<remarks/>
        Public Property Ticket() As String
            Get
                Return Me.ticketField
            End Get
            Set
                Me.ticketField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MemberName() As String
            Get
                Return Me.memberNameField
            End Get
            Set
                Me.memberNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FtpInfo() As String
            Get
                Return Me.ftpInfoField
            End Get
            Set
                Me.ftpInfoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property InternalId() As String
            Get
                Return Me.internalIdField
            End Get
            Set
                Me.internalIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Timeout() As Integer
            Get
                Return Me.timeoutField
            End Get
            Set
                Me.timeoutField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GroupKbn() As String
            Get
                Return Me.groupKbnField
            End Get
            Set
                Me.groupKbnField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property GroupId() As String
            Get
                Return Me.groupIdField
            End Get
            Set
                Me.groupIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MemberAuthFlg() As String
            Get
                Return Me.memberAuthFlgField
            End Get
            Set
                Me.memberAuthFlgField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class Information
        Inherits ResponseBase
        
        ''' <summary>
        ''' Response with four text members: issue date, title, body text and URL. All four are
        ''' Nothing when their elements are missing from the reply.
        ''' </summary>
        Private issueDateField As String
        
        ''' <summary>
        ''' Title and Text are passed through unchanged. No HTML or other encoding is applied here.
        ''' </summary>
        Private titleField As String
        
        Private textField As String
        
        ''' <summary>
        ''' Url is a plain String. It is not checked or turned into a Uri here, so it may hold any
        ''' text.
        ''' </summary>
        Private urlField As String
        
        '''<remarks/>
        Public Property IssueDate() As String
            Get
                Return Me.issueDateField
            End Get
            Set
                Me.issueDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class DeleteFTPFileResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Status members plus the name of the affected file. The shape is identical to
        ''' DeleteFileResponse, but the two are distinct types with distinct XML type names and
        ''' cannot be cast to each other.
        ''' </summary>
        Private fileNameField As String
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class DeleteFileResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Same single FileName member as DeleteFTPFileResponse. The types differ only by name, and
        ''' each must be handled separately.
        ''' </summary>
        Private fileNameField As String
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileDownloadResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Carries both FileName and FileNameFTP, the same pair of names the registration requests
        ''' send. Either can be Nothing if the reply leaves it out.
        ''' </summary>
        Private fileNameField As String
        
        Private fileNameFTPField As String
        
        ''' <summary>
        ''' The update date arrives as text in whatever format the sender used. No conversion to
        ''' DateTime happens here.
        ''' </summary>
        Private date_UpdateField As String
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileNameFTP() As String
            Get
                Return Me.fileNameFTPField
            End Get
            Set
                Me.fileNameFTPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Date_Update() As String
            Get
                Return Me.date_UpdateField
            End Get
            Set
                Me.date_UpdateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileRegistResponse
        Inherits ResponseBase
        
        ''' <summary>
        ''' Plain form of FileRegistResponseEx. It has the same six RESULT_* codes, Result and
        ''' FileID, but lacks CustomerId and FoldKbn. The Ex rules hold: the codes come from the
        ''' reply, and all start at 0 in a new object.
        ''' </summary>
        Private rESULT_CANCELField As Integer
        
        Private rESULT_OVERWRITEField As Integer
        
        Private rESULT_COEXISTField As Integer
        
        Private rESULT_OVERWRITE_THEN_COEXISTField As Integer
        
        Private rESULT_NOFILEField As Integer
        
        Private rESULT_COEXIST_THEN_DELETEDField As Integer
        
        ''' <summary>
        ''' As in the Ex form, a reply without code elements leaves Result and every RESULT_* member
        ''' at 0, so they all compare equal.
        ''' </summary>
        Private resultField As Integer
        
        Private fileIDField As String
        
        '''<remarks/>
        Public Property RESULT_CANCEL() As Integer
            Get
                Return Me.rESULT_CANCELField
            End Get
            Set
                Me.rESULT_CANCELField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE() As Integer
            Get
                Return Me.rESULT_OVERWRITEField
            End Get
            Set
                Me.rESULT_OVERWRITEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST() As Integer
            Get
                Return Me.rESULT_COEXISTField
            End Get
            Set
                Me.rESULT_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_OVERWRITE_THEN_COEXIST() As Integer
            Get
                Return Me.rESULT_OVERWRITE_THEN_COEXISTField
            End Get
            Set
                Me.rESULT_OVERWRITE_THEN_COEXISTField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_NOFILE() As Integer
            Get
                Return Me.rESULT_NOFILEField
            End Get
            Set
                Me.rESULT_NOFILEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RESULT_COEXIST_THEN_DELETED() As Integer
            Get
                Return Me.rESULT_COEXIST_THEN_DELETEDField
            End Get
            Set
                Me.rESULT_COEXIST_THEN_DELETEDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Result() As Integer
            Get
                Return Me.resultField
            End Get
            Set
                Me.resultField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileDetail
        Inherits ResponseBase
        
        ''' <summary>
        ''' Plain form of FileDetailEx without the customer box IDs or PublishUrlFlg. It is not a
        ''' base of FileDetailEx, so the two cannot be converted into each other.
        ''' </summary>
        Private pUBLIC_KBN_PRIVATEField As Integer
        
        Private pUBLIC_KBN_PUBLICField As Integer
        
        Private fileIDField As String
        
        Private fileTitleField As String
        
        Private fileNameField As String
        
        ''' <summary>
        ''' Compared against the PUBLIC_KBN_* members of the same object. Any other Integer is
        ''' stored unchanged.
        ''' </summary>
        Private publicKbnField As Integer
        
        Private commentField As String
        
        Private registerNameField As String
        
        ''' <summary>
        ''' Long, as in FileDetailEx, so sizes beyond the Integer range fit.
        ''' </summary>
        Private fileSizeField As Long
        
        Private date_UpdateField As String
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PRIVATE() As Integer
            Get
                Return Me.pUBLIC_KBN_PRIVATEField
            End Get
            Set
                Me.pUBLIC_KBN_PRIVATEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PUBLIC_KBN_PUBLIC() As Integer
            Get
                Return Me.pUBLIC_KBN_PUBLICField
            End Get
            Set
                Me.pUBLIC_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileID() As String
            Get
                Return Me.fileIDField
            End Get
            Set
                Me.fileIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileTitle() As String
            Get
                Return Me.fileTitleField
            End Get
            Set
                Me.fileTitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PublicKbn() As Integer
            Get
                Return Me.publicKbnField
            End Get
            Set
                Me.publicKbnField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property [Comment]() As String
            Get
                Return Me.commentField
            End Get
            Set
                Me.commentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property RegisterName() As String
            Get
                Return Me.registerNameField
            End Get
            Set
                Me.registerNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FileSize() As Long
            Get
                Return Me.fileSizeField
            End Get
            Set
                Me.fileSizeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Date_Update() As String
            Get
                Return Me.date_UpdateField
            End Get
            Set
                Me.date_UpdateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FileList
        Inherits ResponseBase
        
        ''' <summary>
        ''' Wraps an array of FileDetail, not FileDetailEx. Because the element types are unrelated
        ''' classes, a FileDetailEx array cannot be assigned here. The array is Nothing when the
        ''' reply has no FileDetails element.
        ''' </summary>
        Private fileDetailsField() As FileDetail
        
        '''<remarks/>
        Public Property FileDetails() As FileDetail()
            Get
                Return Me.fileDetailsField
            End Get
            Set
                Me.fileDetailsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderDetail
        Inherits ResponseBase
        
        ''' <summary>
        ''' Plain folder record with the same six members as FolderDetailEx. The types are separate
        ''' and cannot be cast to each other.
        ''' </summary>
        Private fOLDER_KBN_OFFICEField As Integer
        
        Private fOLDER_KBN_PAPWINField As Integer
        
        Private fOLDER_KBN_PUBLICField As Integer
        
        Private folderIDField As String
        
        Private folderNameField As String
        
        ''' <summary>
        ''' FolderKbn is an Integer here, compared against the FOLDER_KBN_* members of the same
        ''' object; a new instance has all four at 0.
        ''' </summary>
        Private folderKbnField As Integer
        
        '''<remarks/>
        Public Property FOLDER_KBN_OFFICE() As Integer
            Get
                Return Me.fOLDER_KBN_OFFICEField
            End Get
            Set
                Me.fOLDER_KBN_OFFICEField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PAPWIN() As Integer
            Get
                Return Me.fOLDER_KBN_PAPWINField
            End Get
            Set
                Me.fOLDER_KBN_PAPWINField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FOLDER_KBN_PUBLIC() As Integer
            Get
                Return Me.fOLDER_KBN_PUBLICField
            End Get
            Set
                Me.fOLDER_KBN_PUBLICField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderID() As String
            Get
                Return Me.folderIDField
            End Get
            Set
                Me.folderIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderName() As String
            Get
                Return Me.folderNameField
            End Get
            Set
                Me.folderNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FolderKbn() As Integer
            Get
                Return Me.folderKbnField
            End Get
            Set
                Me.folderKbnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/oazukariwebservice")>  _
    Public Class FolderList
        Inherits ResponseBase
        
        ''' <summary>
        ''' Wraps an array of FolderDetail. The getter returns the stored array itself, and the
        ''' array stays Nothing when the reply has no FolderDetails element.
        ''' </summary>
        Private folderDetailsField() As FolderDetail
        
        '''<remarks/>
        Public Property FolderDetails() As FolderDetail()
            Get
                Return Me.folderDetailsField
            End Get
            Set
                ' Stores the caller's array reference as given. Later changes to that array show
                ' through this property.
                Me.folderDetailsField = value
            End Set
        End Property
    End Class
    
End Namespace

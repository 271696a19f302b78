' Declares the delegate types for handling completion of asynchronous Hiroba web service calls,
' one per operation. Each one pairs the sender with an operation-specific ...CompletedEventArgs
' that carries that call's result. Most operations appear twice, as _L and _V2_L, and each version
' has its own delegate and argument type, so moving code between versions means changing the
' handler signature too. Option Strict Off permits late binding and implicit narrowing conversions
' throughout the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace HirobaWebService
    
    ''' <summary>
    ''' CheckFileForPublishUrl is declared only in its V2 form here, with no _L counterpart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub CheckFileForPublishUrl_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As CheckFileForPublishUrl_V2_LCompletedEventArgs)
    
    ''' <summary>
    ''' FTP variant of file deletion, kept separate from DeleteFile_L below, with its own argument
    ''' type carrying its result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub DeleteFileFTP_LCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteFileFTP_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub DeleteFileFTP_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteFileFTP_V2_LCompletedEventArgs)
    
    ''' <summary>
    ''' DeleteFile_L and DeleteFile_V2_L are declared with distinct argument types, so switching
    ''' versions means changing the handler's parameter type as well.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub DeleteFile_LCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteFile_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub DeleteFile_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteFile_V2_LCompletedEventArgs)
    
    ''' <summary>
    ''' GetCustomer exists only in the V2 form in this file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetCustomer_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetCustomer_V2_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetFileList_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetFileList_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetFileList_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetFileList_V2_LCompletedEventArgs)
    
    ''' <summary>
    ''' Folder listing mirrors GetFileList above, and each version again has its own argument type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetFolderList_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetFolderList_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetFolderList_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetFolderList_V2_LCompletedEventArgs)
    
    ''' <summary>
    ''' GetInformation exists only in the _L form, with no V2 delegate beside it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetInformation_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetInformation_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetUsedSpace_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsedSpace_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub GetUsedSpace_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As GetUsedSpace_V2_LCompletedEventArgs)
    
    ''' <summary>
    ''' Login_L and Login_V2_L are separate delegates, so a subscriber must use the one that matches
    ''' the call version it makes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub Login_LCompletedEventHandler(ByVal sender As Object, ByVal e As Login_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub Login_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As Login_V2_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub Register_LCompletedEventHandler(ByVal sender As Object, ByVal e As Register_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub Register_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As Register_V2_LCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub Restore_LCompletedEventHandler(ByVal sender As Object, ByVal e As Restore_LCompletedEventArgs)
    
    ''' <summary>
    ''' Restore closes the list, and like most operations here it has both an _L and a _V2_L handler
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
    Public Delegate Sub Restore_V2_LCompletedEventHandler(ByVal sender As Object, ByVal e As Restore_V2_LCompletedEventArgs)
    
End Namespace

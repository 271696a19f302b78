' Declares the delegate types for handling completion of asynchronous SmartUpdate web service
' calls. Each one binds the sender to an operation-specific ...CompletedEventArgs for that call.
' The operations cover login and logout, password change, update checks, connection checks,
' download information and logging, news, window context and a maximum byte query. News and window
' context each have a separate Cloud variant with its own delegate and argument type. Option
' Strict Off allows late binding and implicit narrowing conversions in the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SmartUpdate
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub ChangePasswordCompletedEventHandler(ByVal sender As Object, ByVal e As ChangePasswordCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetDownloadInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetDownloadInfoCompletedEventArgs)
    
    ''' <summary>
    ''' The Cloud variant of GetNewsInfo has its own argument type, separate from the one declared
    ''' below for GetNewsInfo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetNewsInfoCloudCompletedEventHandler(ByVal sender As Object, ByVal e As GetNewsInfoCloudCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetNewsInfoCompletedEventHandler(ByVal sender As Object, ByVal e As GetNewsInfoCompletedEventArgs)
    
    ''' <summary>
    ''' GetWindowContextCloud likewise has its own argument type alongside GetWindowContext.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetWindowContextCloudCompletedEventHandler(ByVal sender As Object, ByVal e As GetWindowContextCloudCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub GetWindowContextCompletedEventHandler(ByVal sender As Object, ByVal e As GetWindowContextCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub HasUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As HasUpdateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub IsConnectCompletedEventHandler(ByVal sender As Object, ByVal e As IsConnectCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub LoginCompletedEventHandler(ByVal sender As Object, ByVal e As LoginCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub LogoutCompletedEventHandler(ByVal sender As Object, ByVal e As LogoutCompletedEventArgs)
    
    ''' <summary>
    ''' SetDownloadLog and SuccessDownload are separate operations with separate handler types, so
    ''' each needs its own subscription.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub SetDownloadLogCompletedEventHandler(ByVal sender As Object, ByVal e As SetDownloadLogCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub SuccessDownloadCompletedEventHandler(ByVal sender As Object, ByVal e As SuccessDownloadCompletedEventArgs)
    
    ''' <summary>
    ''' Its lowercase name differs from the others in this file; Visual Basic matches identifiers
    ''' regardless of case.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.33440")>  _
    Public Delegate Sub getMaxByteCompletedEventHandler(ByVal sender As Object, ByVal e As getMaxByteCompletedEventArgs)
    
End Namespace

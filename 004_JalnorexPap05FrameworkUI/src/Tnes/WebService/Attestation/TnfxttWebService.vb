' Declares completion handler delegates for three groups of asynchronous web service calls, each
' group in its own namespace. The groups are attestation key checking and retrieval; charge list,
' contract and service product lookups; and client counting, listing, setting and office linkage.
' Each delegate pairs the sender with an operation-specific ...CompletedEventArgs. Option Strict
' Off applies to all three namespaces in the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Tnes.WebService.Attestation
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub checkAttestationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As checkAttestationKeyCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getAttestationKeyCompletedEventHandler(ByVal sender As Object, ByVal e As getAttestationKeyCompletedEventArgs)
    
End Namespace

Namespace Tnes.WebService.ChargeProvider
    
    ''' <summary>
    ''' Charge handlers live in a namespace separate from attestation, so callers must import or
    ''' qualify Tnes.WebService.ChargeProvider to use them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getChargeListCompletedEventHandler(ByVal sender As Object, ByVal e As getChargeListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getContractCompletedEventHandler(ByVal sender As Object, ByVal e As getContractCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getServiceProductCompletedEventHandler(ByVal sender As Object, ByVal e As getServiceProductCompletedEventArgs)
    
End Namespace

Namespace Tnes.WebService.ClientOperator
    
    ''' <summary>
    ''' Client operator handlers form the largest group here, with four delegates.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getClientCountCompletedEventHandler(ByVal sender As Object, ByVal e As getClientCountCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub getClientListCompletedEventHandler(ByVal sender As Object, ByVal e As getClientListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub linkageOfficeCompletedEventHandler(ByVal sender As Object, ByVal e As linkageOfficeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.17929")>  _
    Public Delegate Sub setClientCompletedEventHandler(ByVal sender As Object, ByVal e As setClientCompletedEventArgs)
    
End Namespace

' Declares the callback delegate types for the Angel service's asynchronous calls. Each handler
' receives the sender and an argument object specific to its own operation. Option Strict Off
' allows late binding and implicit narrowing conversions in this file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Angel

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub GetInstituteListCompletedEventHandler(ByVal sender As Object, ByVal e As GetInstituteListCompletedEventArgs)

    ''' <summary>
    ''' VB names ignore case, so this name clashes with the Canvas and D2L getParticipantList
    ''' handlers when their namespaces are imported together. Qualify the namespace in that case.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub GetParticipantListCompletedEventHandler(ByVal sender As Object, ByVal e As GetParticipantListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub SSOAuthenticationCompletedEventHandler(ByVal sender As Object, ByVal e As SSOAuthenticationCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub UserAuthenticationCompletedEventHandler(ByVal sender As Object, ByVal e As UserAuthenticationCompletedEventArgs)

End Namespace

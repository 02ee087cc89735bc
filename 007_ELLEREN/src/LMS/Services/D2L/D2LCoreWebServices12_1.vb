' Declares the callback delegates for the D2L core service's asynchronous operations. Four of the
' names repeat in the Canvas namespace, but they are separate types whose argument types differ.
' Each handler must match its own operation's argument type. Option Strict Off is set here as
' well.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.D2L

    ''' <summary>
    ''' Authentication has its own delegate, so login completion is handled apart from the
    ''' data-retrieval callbacks below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub authenticateUserCompletedEventHandler(ByVal sender As Object, ByVal e As authenticateUserCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub exportGradeCompletedEventHandler(ByVal sender As Object, ByVal e As exportGradeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getCourseListCompletedEventHandler(ByVal sender As Object, ByVal e As getCourseListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getInstitutionListCompletedEventHandler(ByVal sender As Object, ByVal e As getInstitutionListCompletedEventArgs)

    ''' <summary>
    ''' No other namespace in this document declares an LDAP-details callback.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getLdapDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As getLdapDetailsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getParticipantListCompletedEventHandler(ByVal sender As Object, ByVal e As getParticipantListCompletedEventArgs)

End Namespace

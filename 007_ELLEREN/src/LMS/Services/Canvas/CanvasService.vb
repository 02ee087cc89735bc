' Declares the callback delegates for the Canvas service's asynchronous operations. Each delegate
' has the sender-plus-arguments shape and takes an argument type tied to one operation. Option
' Strict Off is set here as well.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Canvas

    ''' <summary>
    ''' D2L declares a delegate with this exact name but a different argument type. Qualify the
    ''' namespace in files that import both.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub exportGradeCompletedEventHandler(ByVal sender As Object, ByVal e As exportGradeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getAuthorizationDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As getAuthorizationDetailsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getCourseListCompletedEventHandler(ByVal sender As Object, ByVal e As getCourseListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getInstitutionListCompletedEventHandler(ByVal sender As Object, ByVal e As getInstitutionListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getParticipantListCompletedEventHandler(ByVal sender As Object, ByVal e As getParticipantListCompletedEventArgs)

End Namespace

Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Sakai

    ''' <summary>
    ''' These names repeat the D2L set exactly. Code importing both namespaces must qualify every
    ''' use, since an unqualified name is ambiguous.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub authenticateUserCompletedEventHandler(ByVal sender As Object, ByVal e As authenticateUserCompletedEventArgs)

    ''' <summary>
    ''' A handler of this type takes the sender and an exportGradeCompletedEventArgs, and any method
    ''' with that exact two-parameter shape can be attached.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub exportGradeCompletedEventHandler(ByVal sender As Object, ByVal e As exportGradeCompletedEventArgs)

    ''' <summary>
    ''' Each delegate here names its own args type, so a handler written for one event does not fit
    ''' another.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getCourseListCompletedEventHandler(ByVal sender As Object, ByVal e As getCourseListCompletedEventArgs)

    ''' <summary>
    ''' Both parameters are ByVal, so a handler that reassigns sender or e does not change the
    ''' caller's references.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getInstitutionListCompletedEventHandler(ByVal sender As Object, ByVal e As getInstitutionListCompletedEventArgs)

    ''' <summary>
    ''' A handler for getParticipantList needs getParticipantListCompletedEventArgs as its second
    ''' parameter.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getParticipantListCompletedEventHandler(ByVal sender As Object, ByVal e As getParticipantListCompletedEventArgs)

End Namespace

' Declares four delegate types for handlers of completion events raised by web service calls that
' check the service, export grades, list courses and fetch grade books. Each handler receives the
' sender and an event-arguments object of the matching type. No handler logic lives here.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace LMS.Services.Angel

    ''' <summary>
    ''' All four delegates share this sender-plus-arguments shape and differ only in the argument
    ''' type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
    Public Delegate Sub CheckServiceCompletedEventHandler(ByVal sender As Object, ByVal e As CheckServiceCompletedEventArgs)


    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
    Public Delegate Sub ExportGradesCompletedEventHandler(ByVal sender As Object, ByVal e As ExportGradesCompletedEventArgs)


    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
    Public Delegate Sub GetCourseListCompletedEventHandler(ByVal sender As Object, ByVal e As GetCourseListCompletedEventArgs)


    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
    Public Delegate Sub GetGradeBooksCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeBooksCompletedEventArgs)

End Namespace

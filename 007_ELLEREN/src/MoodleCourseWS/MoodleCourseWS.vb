' Declares the callback delegates for the Moodle course service's asynchronous calls, covering the
' class roster and the courses taught. Each has the sender-plus-arguments shape with its own
' argument type. Option Strict Off is set here as well.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoodleCourseWS

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub getClassRosterCompletedEventHandler(ByVal sender As Object, ByVal e As getClassRosterCompletedEventArgs)

    ''' <summary>
    ''' The Ext variant takes a different argument type from getClassRoster, so it needs a separate
    ''' handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub getClassRosterExtCompletedEventHandler(ByVal sender As Object, ByVal e As getClassRosterExtCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub getTaughtCoursesCompletedEventHandler(ByVal sender As Object, ByVal e As getTaughtCoursesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub getTaughtCoursesExtCompletedEventHandler(ByVal sender As Object, ByVal e As getTaughtCoursesExtCompletedEventArgs)

End Namespace

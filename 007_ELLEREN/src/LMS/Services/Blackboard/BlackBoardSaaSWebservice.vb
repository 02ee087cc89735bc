' Declares one callback delegate per Blackboard service operation, for code that handles the
' operation's completed event. Every delegate has the same sender-plus-arguments shape, but each
' takes its own argument type. A handler written for one operation therefore cannot be attached to
' another, even a closely paired one. Option Strict Off allows late binding and implicit narrowing
' conversions here.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LMS.Services.Blackboard

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub exportGradesCompletedEventHandler(ByVal sender As Object, ByVal e As exportGradesCompletedEventArgs)

    ''' <summary>
    ''' Separate from exportGradesCompletedEventHandler because the argument types differ. Code that
    ''' calls both the plain and Ext variants needs two handler methods.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub exportGradesExtCompletedEventHandler(ByVal sender As Object, ByVal e As exportGradesExtCompletedEventArgs)

    ''' <summary>
    ''' The same name appears in the Canvas and D2L namespaces as a distinct type. Importing more
    ''' than one of these namespaces makes the bare name ambiguous.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getCourseListCompletedEventHandler(ByVal sender As Object, ByVal e As getCourseListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getGradeBookDescriptorsCompletedEventHandler(ByVal sender As Object, ByVal e As getGradeBookDescriptorsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getGradeBookListCompletedEventHandler(ByVal sender As Object, ByVal e As getGradeBookListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub getInstitutionsListCompletedEventHandler(ByVal sender As Object, ByVal e As getInstitutionsListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub importParticipantListCompletedEventHandler(ByVal sender As Object, ByVal e As importParticipantListCompletedEventArgs)

    ''' <summary>
    ''' Like the export pair, the plain and Ext import operations take different argument types, so
    ''' they need different handlers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub importParticipantListExtCompletedEventHandler(ByVal sender As Object, ByVal e As importParticipantListExtCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub makeGradeBookEntryCompletedEventHandler(ByVal sender As Object, ByVal e As makeGradeBookEntryCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub migrateDeviceIdCompletedEventHandler(ByVal sender As Object, ByVal e As migrateDeviceIdCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")> _
    Public Delegate Sub validateUserCompletedEventHandler(ByVal sender As Object, ByVal e As validateUserCompletedEventArgs)

End Namespace

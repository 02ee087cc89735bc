Option Strict Off
Option Explicit On

Imports System
Imports System.Xml.Serialization



''' <summary>
''' Completion handler signatures for the service's asynchronous calls. Each one takes the
''' sender and the CompletedEventArgs type named after its operation.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub SetRemoveSessionCompletedEventHandler(ByVal sender As Object, ByVal e As SetRemoveSessionCompletedEventArgs)

''' <summary>
''' Code that attaches handlers refers to these names exactly as written, including case and
''' spelling, so renaming breaks every subscriber.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub getDeviceListCompletedEventHandler(ByVal sender As Object, ByVal e As getDeviceListCompletedEventArgs)

''' <summary>
''' The sender parameter is typed Object, so a handler that needs the instance raising the event has
''' to cast it; all operation-specific data comes through e.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub AddStudentTestResultsCompletedEventHandler(ByVal sender As Object, ByVal e As AddStudentTestResultsCompletedEventArgs)

''' <summary>
''' Each of these is a Sub, so a handler returns nothing to whoever raises the event; any outcome it
''' must pass on has to be stored elsewhere.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub EchoStringCompletedEventHandler(ByVal sender As Object, ByVal e As EchoStringCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetAuthenticationCompletedEventHandler(ByVal sender As Object, ByVal e As GetAuthenticationCompletedEventArgs)

''' <summary>
''' The delegates differ only in the type of e, so a method written for one operation's args cannot
''' be attached to another operation's delegate unless its second parameter is a type the args widen
''' to, such as Object.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetBuildingClassesCompletedEventHandler(ByVal sender As Object, ByVal e As GetBuildingClassesCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetBuildingTeacherClassesCompletedEventHandler(ByVal sender As Object, ByVal e As GetBuildingTeacherClassesCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetBuildingTeachersCompletedEventHandler(ByVal sender As Object, ByVal e As GetBuildingTeachersCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetBuildingTestStudentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetBuildingTestStudentsCompletedEventArgs)

''' <summary>
''' Several handlers may be combined on one delegate; they run in the order attached and all receive
''' the same e instance, so a change one handler makes to e is seen by the next.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetBuildingTestsCompletedEventHandler(ByVal sender As Object, ByVal e As GetBuildingTestsCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetBuildingsCompletedEventHandler(ByVal sender As Object, ByVal e As GetBuildingsCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetClassStudentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetClassStudentsCompletedEventArgs)

''' <summary>
''' If one combined handler throws, the handlers attached after it are not called for that
''' invocation.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetClassTestStudentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetClassTestStudentsCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetClassTestsCompletedEventHandler(ByVal sender As Object, ByVal e As GetClassTestsCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetCourseSubjectsCompletedEventHandler(ByVal sender As Object, ByVal e As GetCourseSubjectsCompletedEventArgs)

''' <summary>
''' These delegates sit outside any namespace block in this file, so they belong to the project's
''' root namespace and are named directly by code in it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetGradeLevelsCompletedEventHandler(ByVal sender As Object, ByVal e As GetGradeLevelsCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetSubjectGradeTestsCompletedEventHandler(ByVal sender As Object, ByVal e As GetSubjectGradeTestsCompletedEventArgs)

''' <summary>
''' Attaching the same method twice makes it run twice per invocation, since a combined delegate
''' keeps duplicates.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetTeacherTestsCompletedEventHandler(ByVal sender As Object, ByVal e As GetTeacherTestsCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetTestAttributesCompletedEventHandler(ByVal sender As Object, ByVal e As GetTestAttributesCompletedEventArgs)

''' <summary>
''' A handler removed with RemoveHandler must be the same method and target as the one attached;
''' removing a different one leaves the original subscribed.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetTestExistanceCompletedEventHandler(ByVal sender As Object, ByVal e As GetTestExistanceCompletedEventArgs)

''' <summary>
''' The lower-case name is kept as written; it pairs with sayHelloCompletedEventArgs.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub sayHelloCompletedEventHandler(ByVal sender As Object, ByVal e As sayHelloCompletedEventArgs)

' Declares the single callback delegate for the Moodle functional-capabilities service's completed
' event.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoodleFunctionalCapabilitiesWS

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub getFunctionalCapabilitiesCompletedEventHandler(ByVal sender As Object, ByVal e As getFunctionalCapabilitiesCompletedEventArgs)

End Namespace

' Declares the callback delegates for the Moodle grade service's asynchronous operations. These
' cover creating and listing gradebook items, exporting session data, and three families of score
' calls: add, override and post. Most score calls come in a plain form and a ByDto form. Each
' delegate takes an argument type of its own, so the two forms of a call cannot share a handler.
' Option Strict Off allows late binding and implicit narrowing in this file.
Option Strict Off
Option Explicit On

Imports System
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace MoodleGradeWS

    ''' <summary>
    ''' The ByDto and plain add operations are separate delegates. Choose the handler that matches
    ''' the form of the call being made.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub addToIndividualScoreByDtoCompletedEventHandler(ByVal sender As Object, ByVal e As addToIndividualScoreByDtoCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub addToIndividualScoreCompletedEventHandler(ByVal sender As Object, ByVal e As addToIndividualScoreCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub createGradebookItemCompletedEventHandler(ByVal sender As Object, ByVal e As createGradebookItemCompletedEventArgs)

    ''' <summary>
    ''' Session export is the only non-score, non-gradebook-item callback here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub exportSessionDataCompletedEventHandler(ByVal sender As Object, ByVal e As exportSessionDataCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub listGradebookItemsCompletedEventHandler(ByVal sender As Object, ByVal e As listGradebookItemsCompletedEventArgs)

    ''' <summary>
    ''' These live outside ELLEREN.LMS.Services, so importing the Angel, Blackboard, Canvas, D2L or
    ''' Sakai handlers does not bring them into scope.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub overrideIndividualScoreByDtoCompletedEventHandler(ByVal sender As Object, ByVal e As overrideIndividualScoreByDtoCompletedEventArgs)

    ''' <summary>
    ''' This is the plain counterpart of the ByDto override above, and its argument type is separate
    ''' from that one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub overrideIndividualScoreCompletedEventHandler(ByVal sender As Object, ByVal e As overrideIndividualScoreCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub postIndividualScoreByDtoCompletedEventHandler(ByVal sender As Object, ByVal e As postIndividualScoreByDtoCompletedEventArgs)

    ''' <summary>
    ''' This is the plain counterpart of postIndividualScoreByDto. Each posting form needs its own
    ''' handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub postIndividualScoreCompletedEventHandler(ByVal sender As Object, ByVal e As postIndividualScoreCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub postScoresCompletedEventHandler(ByVal sender As Object, ByVal e As postScoresCompletedEventArgs)

    ''' <summary>
    ''' postScoresOverrideAll has its own delegate, separate from postScores. A handler written for
    ''' one of these bulk operations cannot be reused for the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2556.0")> _
    Public Delegate Sub postScoresOverrideAllCompletedEventHandler(ByVal sender As Object, ByVal e As postScoresOverrideAllCompletedEventArgs)

End Namespace

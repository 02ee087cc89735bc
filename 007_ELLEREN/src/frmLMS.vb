' Partial form class holding the designer-managed disposal logic and the form's working state: LMS
' descriptors, the current session and course, D2L authentication context with user credentials, a
' token and the loaded course list.
Imports System.ComponentModel
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports Lorvonia.TTSessionLibrary
Imports ELLEREN.LMSServiceAdapter
Imports VelviTra
Imports D2L.Extensibility.AuthSdk
Imports TurningControls
Imports Newtonsoft.Json.Linq
Imports Turning.Repository

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmLMS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form releases its handle and child controls even if
        ' disposing the component container throws.
        Try
            ' components stays Nothing when the designer added no non-visual components, and
            ' managed cleanup is skipped when disposing is False, as in a finalizer call.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Const COL_TYPE_NONSESSION As String = "NonSession"

    ''' <summary>
    ''' None of these fields is initialized here, so each starts as Nothing until some method
    ''' assigns it.
    ''' </summary>
    Private oDescriptor As LMSDescriptor.LMSDescriptor
    Private oSessDescriptor As LMSDescriptor.LMSDescriptor
    Public WorkingPath As String
    Public RootDocumentsPath As String
    Dim oSession As TTSession

    Private selected_institute As String
    Private oCourse As Turning.Repository.TTCourse

    Private uri As Uri
    Private strparameters As Hashtable
    Private resultUri As Uri
    Private appContext As D2L.Extensibility.AuthSdk.ID2LAppContext
    Private d2l_userid As String
    Private d2l_userkey As String
    Private _CurrentLMS As String
    Private _token As String
    Private turningCourses As List(Of ILMSCourse)
    Private nodeMap As String

End Class

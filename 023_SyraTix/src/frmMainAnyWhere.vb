' Holds the state of a polling form that implements viewer interfaces for polling, participant
' lists, messaging and sessions. It also maps the current question's type to a localized label.
' Most fields serve slide and resize animations. Each animated dimension (width, left, height and
' top) keeps its own start time, initial value, delta and target, with a timer for each direction.
' Other fields carry flags for dialogs, closing, drag tracking and the start-polling button. It
' declares the Windows user-name call and the message constants used for dragging the window.
Imports System.Drawing
Imports System.Management
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports TTChart
Imports ELLEREN
Imports TTPollingController
Imports TTResponseGrids
Imports TTResponseSources
Imports TTResponseWare
Imports CYVIRO

Imports Lorvonia.TTSessionLibrary
Imports SyraTix.AnyWhereControllerModule
Imports SyraTix.TTExceptionHandlerModule
Imports System.Deployment.Application

Imports System.Threading.Thread
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMainAnyWhere
    Inherits CYVIRO.PillBoxForm
    Implements ITTPollingViewer, ITTParticipantListViewer, ITTMessagingViewer, ITTSessionViewer

#Region " Private Variables "
    Private m_bQListDisplayed As Boolean
    Public bPopulatingQuestionListCombo As Boolean
    Private m_oPresentationQuestion As TTQuestion
    Friend bShowLastPolled As Boolean
#End Region

#Region " Controls "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region

#Region " Public Variables "
    Public m_bUserCancelled As Boolean
    Public allowUpload As Boolean
#End Region

#Region " Private Dll Functions and Types "
    ''' <summary>
    ''' The ANSI call writes the current user's name into a string the caller has already sized.
    ''' nSize goes in as the buffer length and comes back as the number of characters written,
    ''' including the terminating null. A zero return means the call failed.
    ''' </summary>
    Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
#End Region

#Region " Friend Functions and Types "
    ''' <summary>
    ''' Returns an empty string when there is no session or no current question, so callers can
    ''' display the result directly. Single-response questions are split further, and the
    ''' group-assignment check runs first. Such a question therefore reads as demographic even if it
    ''' is also true/false. Otherwise the question is cast to MultiChoiceQuestion, which throws if
    ''' it is some other class. Any type not listed here falls to the unknown label.
    ''' </summary>
    Private Function PollingTypeText() As String
        If AnyWhereObject.CurrentSession Is Nothing Then Return ""
        If AnyWhereObject.CurrentSession.CurrentQuestion Is Nothing Then Return ""
        Select Case AnyWhereObject.CurrentSession.CurrentQuestion.TPQuestionType

            Case Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse
                'multiple choice
                If AnyWhereObject.CurrentSession.CurrentQuestion.GroupAssignment Then
                    Return My.Resources.Localization.Demographic
                ElseIf CType(AnyWhereObject.CurrentSession.CurrentQuestion, MultiChoiceQuestion).TrueFalse Then
                    Return My.Resources.Localization.TrueFalse
                Else
                    Return My.Resources.Localization.MultipleChoice
                End If

            Case Lorvonia.TTSessionLibrary.TTQuestionType.MultiResponse
                Return My.Resources.Localization.MultiResponse

            Case Lorvonia.TTSessionLibrary.TTQuestionType.ShortAnswer
                Return My.Resources.Localization.ShortAnswer

            Case Lorvonia.TTSessionLibrary.TTQuestionType.Numeric
                Return My.Resources.Localization.NumericResponse

            Case Lorvonia.TTSessionLibrary.TTQuestionType.Essay
                Return My.Resources.Localization.Essay

            Case Lorvonia.TTSessionLibrary.TTQuestionType.M2M
                Return My.Resources.Localization.M2M

            Case Lorvonia.TTSessionLibrary.TTQuestionType.Matching
                Return My.Resources.Localization.Matching

            Case Lorvonia.TTSessionLibrary.TTQuestionType.PriorityRanking
                Return My.Resources.Localization.PriorityRanking

            Case Else
                Return My.Resources.Localization.Unknown
        End Select
    End Function
#End Region

#Region " Private Variables "

    'USED FOR SHOWBARS EXPANDO EFFECT
    Dim tExpand As System.Windows.Forms.Timer
    Dim tCollapse As System.Windows.Forms.Timer
    Dim tMoveLeft As System.Windows.Forms.Timer
    Dim tMoveRight As System.Windows.Forms.Timer
    Dim tMoveUp As System.Windows.Forms.Timer
    Dim tMoveDown As System.Windows.Forms.Timer     ' NEW TIMERS FOR MOVEING UP AND DOWN

    ''' <summary>
    ''' Both stages aim to finish in 250 ms. At the 10 ms frame interval below, that is about 25
    ''' frames, and fewer if ticks arrive late.
    ''' </summary>
    Const MOVE_DURATION As Integer = 250
    Const EXPAND_DURATION As Integer = 250

    ' Frame intervals (ms) of the animation timers; the stages time themselves by the clock.
    Private kEXPAND_TICK As Object = 10
    Private kCOLLAPSE_TICK As Object = 10
    Private kUP_TICK As Object = 10
    Private kDOWN_TICK As Object = 10
    Private kRIGHT_TICK As Object = 10
    Private kLEFT_TICK As Object = 10

    ''' <summary>
    ''' When expanded, the poll group is 20 px wider than its button (111 − 91).
    ''' </summary>
    Private Const POLL_BUTTON_EXPANDED_WIDTH As Integer = 91
    Private Const POLL_GROUP_EXPANDED_WIDTH As Integer = 111
    Private Const FORM_EXPANDED_WIDTH As Integer = 256
    ''' <summary>
    ''' With the question list shown, the form is 27 px taller than the plain expanded height (142 −
    ''' 115).
    ''' </summary>
    Private Const FORM_EXPANDED_HEIGHT_QUESTIONLIST As Integer = 142  ' THIS IS THE CONSTANT BECAUSE OF THE DRAGON BUTTONS SHOWN
    Private Const FORM_EXPANDED_HEIGHT As Integer = 115   ' New Session Window is resizing by size change factor issue - so made form expand height constant

    Private scaleFactor As SizeF

    Private wStart As DateTime    ' Used for form expando
    Private lStart As DateTime

    Private wFrameRate As Long
    Private wTime As Long
    Private lFrameRate As Long
    Private lTime As Long

    ''' <summary>
    ''' Width, left, height and top each keep their own initial, delta and target values, so
    ''' horizontal and vertical stages hold separate state.
    ''' </summary>
    Private initialWidth As Long
    Private widthDelta As Long
    Private targetWidth As Long

    Private initialLeft As Long
    Private leftDelta As Long
    Private targetLeft As Long

    Private hStart As DateTime  ' Used for form expando
    Private tStart As DateTime

    Private hFrameRate As Long
    Private hTime As Long
    Private tFrameRate As Long
    Private tTime As Long

    Private initialHeight As Long
    Private heightDelta As Long
    Private targetHeight As Long

    Private initialTop As Long
    Private topDelta As Long
    Private targetTop As Long

    Private isAnimating As Boolean

    Public b_DialogUp As Boolean
    Private _ShowbarInfoEnabled As Boolean
    Private _ExitMenuItemClicked As Boolean

    Private IconClickSpan As TimeSpan
    Private IconClickTime As DateTime

    Private oDockedCI As SoldaLin.frmLoginInfo
    Friend bStartPollingButtonFlag As Boolean

#End Region
    Public bClosing As Boolean
    ''' <summary>
    ''' Sent together, these standard Windows values make the system treat a mouse press as if it
    ''' were on the title bar, which starts a native window move.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1  'Reference for UI Touch/Move From MCLive
    Private Const HT_CAPTION As Integer = 2

    Private Const ANYWHERE_CONTEXT_HELP_LINK As String = "http://help.showbar.example/Polling/AP/AbouttheAPShowbar.htm"

    Private iPosition As Integer           ' USED FOR MULTIPLE SCREEN DRAG PURPOSES ONLY
    Private iStartPosition As Integer       ' STARTING MOUSE POSITION
    Private FormDrag As Boolean ' USED for move purposes only

    ''' <summary>
    ''' Stored as Date, the Visual Basic alias of DateTime, like the other start stamps.
    ''' </summary>
    Private seatWarningStart As Date

End Class

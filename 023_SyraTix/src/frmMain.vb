' Holds the designer-managed declarations of the main form: the Dispose override that releases its
' component container, the menus, buttons, panels and timers it owns as WithEvents fields, and the
' class-level fields that carry its state. Nothing here runs by itself. Dispose is driven by the
' form's lifetime, and the fields are storage that other members of the class read and write. The
' state fields fall into groups for size and position animation with its timers, for dragging the
' form, and for flags about dialogs, closing and the question list.
Imports System
Imports System.Threading
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports Turning.SyraTix
Imports Turning.TTAnywhere
Imports Turning.Anywhere.Data
Imports System.Net.Mime.MediaTypeNames

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits CYVIRO.PillBoxForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes MyBase.Dispose run even if disposing the component container throws,
        ' so the form's own handle and resources are still released.
        Try
            ' components is disposed only on an explicit Dispose call, where disposing is True.
            ' During finalization, managed objects are left alone because they may already have
            ' been finalized. components can be Nothing if no designer component needed a
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each control is held in a Friend WithEvents field, so handlers in the class can attach
    ''' through Handles clauses. Assigning a new control to a field moves those handlers to the new
    ''' control.
    ''' </summary>
    Friend WithEvents mnuMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents HereToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnExpand As CYVIRO.TTButton
    Friend WithEvents btnCharts As CYVIRO.TTButton
    Friend WithEvents btnPoll As CYVIRO.TTButton
    Friend WithEvents btnMenu As CYVIRO.TTButton
    Friend WithEvents nicoTPAW As System.Windows.Forms.NotifyIcon
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tmrUpdateChart As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuQuestion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuParticipant As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuItemQuestionInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFeedback As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuResetSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContinueSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlQuestionInfo As CYVIRO.TTPanel
    Friend WithEvents mnuQuestionList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Question1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Question2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tmrMarquee As System.Windows.Forms.Timer
    Friend WithEvents lblResponsesCaption As CYVIRO.TTLabel
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPresentation As CYVIRO.TTButton
    Friend WithEvents btnClose As CYVIRO.TTButton
    Friend WithEvents btnMinimize As CYVIRO.TTButton
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAnonymousQuestion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRegistrationTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuStartPollingContainer As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnCloseQList As CYVIRO.TTButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnResponseGrid As CYVIRO.TTButton
    Friend WithEvents btnTimer As CYVIRO.TTButton
    Friend WithEvents btnConnInfo As CYVIRO.TTButton
    Friend WithEvents gbPoll As CYVIRO.TTGroupBox
    Friend WithEvents btnInsertMenu As CYVIRO.TTButton
    Friend WithEvents cmbQuestionList As CYVIRO.TTSeparatorComboBox
    Friend WithEvents mnuPoll As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' The answer-count items run from 2 through 10, which makes nine entries.
    ''' </summary>
    Friend WithEvents mnu2Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu3Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu4Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu5Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu6Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu7Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu8Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu9Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu10Answer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuShortAnswer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNumericResp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCustomQuestion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStopPolling As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEssay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeamAssignment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSaveAsNewSession As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectedPList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSelectedQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCloseQuestionList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGroupAssignment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnMessaging As CYVIRO.TTButton
    Friend WithEvents gbButtons As CYVIRO.TTGroupBox
    Friend WithEvents gbExpand As CYVIRO.TTGroupBox
    Friend WithEvents gbMenu As CYVIRO.TTGroupBox
    Friend WithEvents gbCloseQList As CYVIRO.TTGroupBox
    Friend WithEvents pnlPollingButtonDivider As System.Windows.Forms.Panel
    Friend WithEvents gbResponses As CYVIRO.TTGroupBox
    Friend WithEvents lblResponses As CYVIRO.TTLabel
    Friend WithEvents lblResponseCount As CYVIRO.TTLabel
    Friend WithEvents mnuResponseWare As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuMultipleResponse As ToolStripMenuItem

#Region "Windows API"
    ''' <summary>
    ''' This is the Win32 ANSI GetUserName. lpBuffer must be a string already sized to nSize
    ''' characters, because the call writes into it. On success, nSize comes back as the length
    ''' written including the terminating null, and the return value is nonzero.
    ''' </summary>
    Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
#End Region

#Region "Constants"
    Const MOVE_DURATION As Integer = 250 'animation duration, in milliseconds
    Const EXPAND_DURATION As Integer = 250 'animation duration, in milliseconds

    ''' <summary>
    ''' With one As clause in a multi-name Dim, all six fields are typed Object, and at class level
    ''' Dim makes them Private.
    ''' </summary>
    Dim kEXPAND_TICK, kCOLLAPSE_TICK, kUP_TICK, kDOWN_TICK, kRIGHT_TICK, kLEFT_TICK As Object
#End Region

#Region "Class Level Variables"
    ''' <summary>
    ''' The Date fields start at Date.MinValue and the Int64 fields at zero until a member assigns
    ''' them. Any elapsed-time calculation therefore needs its start value set first.
    ''' </summary>
    Dim wStart As Date
    Dim lStart As Date
    Dim wFrameRate, wTime, lFrameRate, lTime As Int64
    Dim initialWidth, widthDelta, targetWidth, initialLeft, leftDelta, targetLeft As Int64

    ''' <summary>
    ''' This second set has the same shapes as the width and left set above, here for height and
    ''' top.
    ''' </summary>
    Dim hStart As Date
    Dim tStart As Date
    Dim hFrameRate, hTime, tFrameRate, tTime As Int64
    Dim initialHeight, heightDelta, targetHeight, initialTop, topDelta, targetTop As Int64

    Dim isAnimating As Boolean
    ''' <summary>
    ''' These are Public fields, writable from any code holding the form, and both start False.
    ''' </summary>
    Public _KeepChartOpen As Boolean
    Public b_DialogUp As Boolean

#End Region

    ''' <summary>
    ''' This is Public and starts False.
    ''' </summary>
    Public m_bUserCancelled As Boolean

    Private _ShowbarInfoEnabled As Boolean
    Private _ExitMenuItemClicked As Boolean

    ''' <summary>
    ''' These six timers are plain Private fields without WithEvents. Their Tick handlers cannot use
    ''' Handles clauses and must be attached with AddHandler after each timer is created. Until then
    ''' the fields are Nothing.
    ''' </summary>
    Private tExpand As System.Windows.Forms.Timer
    Private tCollapse As System.Windows.Forms.Timer
    Private tMoveLeft As System.Windows.Forms.Timer
    Private tMoveRight As System.Windows.Forms.Timer
    Private tMoveUp As System.Windows.Forms.Timer
    Private tMoveDown As System.Windows.Forms.Timer

    ''' <summary>
    ''' IconClickTime starts at DateTime.MinValue and IconClickSpan at TimeSpan.Zero.
    ''' </summary>
    Private IconClickSpan As TimeSpan
    Private IconClickTime As DateTime

    ''' <summary>
    ''' Class-level Dim makes this Private, and it stays Nothing until assigned.
    ''' </summary>
    Dim oDockedCI As SoldaLin.frmLoginInfo
    ''' <summary>
    ''' Friend makes this visible to any code in the same assembly.
    ''' </summary>
    Friend bStartPollingButtonFlag As Boolean
    Public bClosing As Boolean

#Region "Code to move form by dragging"

    ''' <summary>
    ''' These are standard Win32 values: &amp;HA1 is the non-client left-button-down message and
    ''' &amp;H2 is the caption hit-test code. Sending them together makes Windows treat a mouse
    ''' press as a press on the title bar and start its own window drag.
    ''' </summary>
    Const WM_NCLBUTTONDOWN As Integer = &HA1
    Const HT_CAPTION As Integer = &H2

    ''' <summary>
    ''' This position and drag state is zero and False until set.
    ''' </summary>
    Private iPosition As Integer
    Private iStartPosition As Integer
    Private FormDrag As Boolean

#End Region

    ''' <summary>
    ''' This Public Boolean is False by default and can be read and set from outside the form.
    ''' </summary>
    Public bPopulatingQuestionListCombo As Boolean
    ''' <summary>
    ''' This Private reference to a question from the session library is Nothing until assigned.
    ''' </summary>
    Private m_oPresentationQuestion As Lorvonia.TTSessionLibrary.TTQuestion
    Friend bShowLastPolled As Boolean

End Class

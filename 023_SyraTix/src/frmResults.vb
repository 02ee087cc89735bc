' Declares the controls and per-form state of a results window that implements the polling and
' session viewer interfaces, and releases its component container when disposed. The fields hold
' the question being shown, an optional linked question, the axis labels and one or two series of
' doubles for the chart, and labels for a correct value and a match count. A single shared state
' object is kept across every instance of the form.
Imports System.Threading
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.CompilerServices
Imports Turning

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmResults
    Inherits System.Windows.Forms.Form
    Implements TTPollingController.ITTPollingViewer
    Implements TTPollingController.ITTSessionViewer

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base form still disposes itself even if disposing the
        ' component container throws.
        Try
            ' Components are released only on an explicit dispose (disposing is True), and only if
            ' the container was ever created.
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
    ''' With WithEvents, any handler declared with a Handles clause on these controls is attached
    ''' and detached automatically whenever the field is assigned.
    ''' </summary>
    Friend WithEvents PercentageOneDecimalPlaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PercentageTwoDecimalPlacesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbsoluteCountToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnToggle As CYVIRO.TTButton
    Friend WithEvents pnlChart As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents pnlFIBNumericTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnEditMode As CYVIRO.TTButton
    Friend WithEvents lblChartToggle As CYVIRO.TTLabel
    Friend WithEvents lblNoResults As System.Windows.Forms.Label
    Friend WithEvents cboLink As System.Windows.Forms.ComboBox
    Friend WithEvents btnChangeDisplay As CYVIRO.TTButton
    Friend WithEvents pnlLeaderBoard As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmsChangeDisplay As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNone As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTeamLeaderboard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPartLeaderBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFastestResponders As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblComparative As CYVIRO.TTLabel
    Friend WithEvents pnlFIBNumericMain As System.Windows.Forms.Panel
    Friend WithEvents pnlFIBNumericData As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlFIBNumericChart As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents pnlMenu As CYVIRO.TTPanel
    Friend WithEvents btnToggleMenu As CYVIRO.TTButton
    Friend WithEvents pnlMenuContent As CYVIRO.TTPanel
    Friend WithEvents btnDemographic As CYVIRO.TTButton
    Friend WithEvents cmsDemographics As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNone_Demographics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlDemographics As System.Windows.Forms.Panel
    Friend WithEvents lblDemographicName As System.Windows.Forms.Label
    Friend WithEvents pnlDemographicsChart As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents btnNextDemographic As CYVIRO.TTButton
    Friend WithEvents btnPreviousDemographic As CYVIRO.TTButton
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler can update controls
    ''' directly without marshalling.
    ''' </summary>
    Friend WithEvents tmrLiveResults As System.Windows.Forms.Timer
    Friend WithEvents btnFIBNumericCloud As System.Windows.Forms.RadioButton
    Friend WithEvents btnFIBNumericTable As System.Windows.Forms.RadioButton
    Friend WithEvents btnFIBNumericChart As System.Windows.Forms.RadioButton
    Friend WithEvents pnlFIBNumericWordCloud As CYVIRO.TTDoubleBufferedPanel
    Friend WithEvents btnShowWordCount As System.Windows.Forms.Button
    Friend WithEvents pnlEssayCloud As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As CYVIRO.TTButton

#Region " Member Variables "

    Private iAnswerCorrect As Integer

    Private m_oAxisLabels() As String          'Labels used on the axis
    Private m_oElements() As Double      'Data stored for the question.  Can be count, percent
    Private m_oElements2() As Double     'Data stored for the second question.  Can be count, percent
    ''' <summary>
    ''' Only Integer division is possible here, so a divisor of zero must be checked before use.
    ''' </summary>
    Private m_oDivisor2 As Integer
    Private m_CorrectValue As String 'Backup of what the correct value should be.
    Private m_MatchCount As String   'Backup of what the match count should be.
    Private m_oQuestion As Lorvonia.TTSessionLibrary.ITTQuestion       'Question we are currently displaying, if one isn't selected, we don't display
    Private m_oLinkedQuestion As Lorvonia.TTSessionLibrary.ITTQuestion 'Question that is linked to the current one.
    Private m_Settings As iTTTPAWSettings

    'Labels for showing count and percentages.

    Dim oCorrectValueDescription As Label
    ''' <summary>
    ''' Dim at class level declares a private field, the same as Private.
    ''' </summary>
    Dim oCorrectValue As Label

    Dim oMatchCountLabel As Label

#Region "Leaderboard Variables"
    ''' <summary>
    ''' An upper bound of 20 leaderboard table items, fixed as a constant, so it cannot be changed
    ''' at run time.
    ''' </summary>
    Private Const kMaxLeaderboardTableItems As Integer = 20
#End Region

    ''' <summary>
    ''' As a Shared field it is created once, on first use of the class, and shared by all open and
    ''' later frmResults forms, so state carries over after a form closes.
    ''' </summary>
    Private Shared LastState As New frmResultsLastState()

#End Region

End Class

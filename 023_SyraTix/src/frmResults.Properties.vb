' Declares the state and constructor of a results form that acts as both a polling viewer and a
' session viewer. The constructor stores the settings, seeds the chart data with a one-entry
' placeholder, disables the right-click menu and then calls DisplayControls, so fields such as
' eResultsDisplay and the edit flags keep their defaults until other code changes them.
Imports Lorvonia.TTSessionLibrary
Imports TTPollingController
Imports TTUserControls
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Threading


Partial Public Class frmResults
    Inherits System.Windows.Forms.Form
    Implements ITTPollingViewer
    Implements ITTSessionViewer

    Public Property IsSessionEditor() As Boolean
        Get
            Return m_IsSessionEditor
        End Get
        Set(ByVal Value As Boolean)
            m_IsSessionEditor = Value
        End Set
    End Property


    ' Need to allow access to this question
    Public ReadOnly Property Question() As ITTQuestion
        Get
            Return m_oQuestion
        End Get
    End Property

    Public LeaderBoard As TPLeaderBoard = frmResults.TPLeaderBoard.None

    Public m_bEditMode As Boolean = False ' don't use the API EditMode for the local edit status

    Public Property EditMode() As Boolean
        Get
            If m_bEditMode Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            m_bEditMode = Value
        End Set
    End Property

    Private m_bCaptureChartSize As Boolean = False

    Private bFlip As Boolean = True

    Private m_oQuestionTitle As String = ""
    Private m_IsSessionEditor As Boolean = False
    Private m_CanToggleResultType As Boolean = False
    Public KeepChartOpen As Boolean = False

    Private eResultsDisplay As iTTTPAWSettings.TTResultsDisplay = iTTTPAWSettings.TTResultsDisplay.CHART

    Private iSelectedDemographic As Integer = -1

    Public Sub New(ByVal settings As iTTTPAWSettings)

        ' This call is required by the designer.
        InitializeComponent()

        m_Settings = settings

        ' One empty label and one zero value keep the axis label and element arrays non-empty and
        ' of equal length before real data arrives; the divisor also starts at 0.
        Dim labels() As String = {""}
        Dim data() As Double = {0.0}

        m_oAxisLabels = labels
        m_oElements = data
        m_oDivisor = 0
        ' Add any initialization after the InitializeComponent() call.
        m_CorrectValue = ""
        m_MatchCount = ""
        cmsRightClick.Enabled = False

        ' The caption becomes the product name only when an AnywhereObject exists; otherwise the
        ' designer's caption stays.
        If Not AnyWhereControllerModule.AnywhereObject Is Nothing Then
            Me.Text = My.Application.Info.ProductName
        End If

        ' Runs after m_Settings and the placeholders are set, so it sees them.
        DisplayControls()

        cmsChangeDisplay.Renderer = New CYVIRO.TPMenuRenderer()
        cmsRightClick.Renderer = New CYVIRO.TPMenuRenderer()
        cmsToggle.Renderer = New CYVIRO.TPMenuRenderer()
    End Sub

End Class

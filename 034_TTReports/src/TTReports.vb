' The reports viewer control (hosted by 013's frmReportsViewer and 003's frmReports): a list of reports on one session and the browser that shows the chosen one.
Imports TurningControls

Public Class TTReports
    Inherits UserControl

    ''' <summary>Raised by the Close button; the host closes its form.</summary>
    Public Event Close()

    ''' <summary>The host's settings (013's TCSettings, 003's iTTTPSettings); the reports read none of them.</summary>
    Private Shared _settings As Object

    Private WithEvents lstReports As New ListBox
    Private WithEvents btnPrint As New StandardButton
    Private WithEvents btnClose As New StandardButton
    Private ReadOnly _browser As New WebBrowser
    Private _session As ITTQuestionList
    Private _sessionInfo As Object
    Private _resultsLicensed As Boolean = True
    Private _html As String = String.Empty

    Public Sub New()
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
        btnClose.Text = My.Resources.Localization.Close
        btnClose.Dock = DockStyle.Right
        btnPrint.Text = My.Resources.Localization.Print
        btnPrint.Dock = DockStyle.Right
        pnlButtons.Controls.AddRange({btnPrint, btnClose})
        lstReports.Dock = DockStyle.Left
        lstReports.Width = 200
        _browser.Dock = DockStyle.Fill
        Controls.AddRange({_browser, lstReports, pnlButtons})
        Size = New Size(800, 600)
    End Sub

    Public Shared Sub SetSettings(ByVal settings As Object)
        _settings = settings
    End Sub

    ''' <summary>Without an instructor licence the account may only author: the results reports are then not offered, only the question lists.</summary>
    Public Sub CheckLicensing(ByVal session As TTSession)
        _resultsLicensed = Not UserAccount.AuthorOnly
    End Sub

    ''' <summary>Fills the reports list and selects the first report.</summary>
    Public Sub LoadAvailableReports()
        lstReports.Items.Clear()
        If _resultsLicensed Then
            lstReports.Items.Add(New TTSessionSummaryReport)
            lstReports.Items.Add(New TTSessionParticipantsReport)
        End If
        lstReports.Items.Add(New TTTeacherQuestionListReport With {.ShowStandards = True, .ShowMaxPoints = True})
        lstReports.Items.Add(New TTStudentQuestionListReport)
        lstReports.Items.Add(New TTAnswerKeyQuestionListReport)
        lstReports.SelectedIndex = 0
    End Sub

    ''' <summary>The session (a TTSession) to report on, and its repository TTSessionInfo or Nothing.</summary>
    Public Sub SetSession(ByVal oSession As Object, ByVal oSessionInfo As Object)
        _session = DirectCast(oSession, ITTQuestionList)
        _sessionInfo = oSessionInfo
    End Sub

    ''' <summary>Shows the selected report on the session.</summary>
    Public Sub DisplayReport()
        ShowReport(False)
    End Sub

    ''' <summary>The HTML of the report last shown.</summary>
    Public ReadOnly Property ReportHTML As String
        Get
            Return _html
        End Get
    End Property

    Public Function RequestClose() As Boolean
        Return True
    End Function

    Private Sub ShowReport(ByVal bPrint As Boolean)
        Dim report = TryCast(lstReports.SelectedItem, TTBaseSessionReport)
        If report Is Nothing OrElse _session Is Nothing Then Return
        report.SetSession(_session, _sessionInfo)
        report.InitiateReport(_browser, bPrint)
        _html = report.HTML
    End Sub

    Private Sub lstReports_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstReports.SelectedIndexChanged
        DisplayReport()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        ShowReport(True)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        RaiseEvent Close()
    End Sub

End Class

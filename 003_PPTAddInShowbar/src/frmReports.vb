' Shows reports for a copy of a session: ShowSession names the copy, prepares the viewer and
' displays it, and every close of the form goes through the viewer's RequestClose check.
Imports Turning.TTReports
Imports Turning.Repository

Public Class frmReports
    Public Sub ShowSession(ByVal m_oSession As Lorvonia.TTSessionLibrary.TTSession)
        Dim oReportSession As Lorvonia.TTSessionLibrary.TTSession = m_oSession.CopySession()

        ' If CopySession returns Nothing, the form displays nothing.
        If Not (oReportSession Is Nothing) Then
            If Not String.IsNullOrEmpty(m_oSession.Name) Then
                oReportSession.Name = m_oSession.Name
            Else
                ' A session without a name is shown under the localized current-session label.
                oReportSession.Name = My.Resources.Localization.CurrentSession
            End If
            TtReports1.CheckLicensing(oReportSession)
            TtReports1.LoadAvailableReports()

            ' Settings are applied before the session is set and the report displayed.
            TTReports.SetSettings(ControlModule.g_oSettings)
            TtReports1.SetSession(oReportSession, Nothing)
            TtReports1.DisplayReport()
        End If

    End Sub

    Private Sub CloseReports() Handles TtReports1.Close
        Me.Close()
    End Sub

    Private Sub frmReports_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The viewer can veto any close, including one started by its own Close event through
        ' CloseReports.
        If Not TtReports1.RequestClose Then e.Cancel = True
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Centering.CenterToPowerPoint(Me)

    End Sub


End Class

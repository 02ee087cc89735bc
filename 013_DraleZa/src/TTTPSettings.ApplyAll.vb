' Handles events on a settings user control that is a partial class of TTTPSettings. Each "apply
' all" button passes a setting-name string and the matching current value from the shared
' g_oSettings object to ApplyAll. Checkbox and sound handlers write control state straight into
' g_oSettings as it changes. RestoreDefaults reloads the control from a freshly built TCSettings,
' and scrolling is held still when focus lands on a TTGroupBox.
Option Explicit On

Imports TTSessionLibrary

Partial Class TTTPSettings
    Inherits System.Windows.Forms.UserControl
    Implements iTTSettingsControl

#Region "Save/Load"

    ''' <summary>
    ''' Each apply-all handler pairs a name string with the g_oSettings property it belongs to, so
    ''' adding a button means keeping that pair in step.
    ''' </summary>
    Private Sub btnApplyAll_FastestPartCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_FastestPartCount.Click
        ApplyAll("TPParticipantCount_FastestResponders", g_oSettings.ParticipantCount_FastestResponders)
    End Sub

    Private Sub btnApplyAll_PartScorePartInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_PartScorePartInfo.Click
        ApplyAll("TPParticipantInfo_ParticipantScores", g_oSettings.ParticipantInfo_ParticipantScores)
    End Sub

    Private Sub btnApplyAll_PartScorePartCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_PartScorePartCount.Click
        ApplyAll("TPParticipantCount_ParticipantScores", g_oSettings.ParticipantCount_ParticipantScores)
    End Sub

    Private Sub btnApplyAll_PartScoreCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_PartScoreCalc.Click
        ApplyAll("TPScoreCalculation_ParticipantScores", g_oSettings.ScoreCalculation_ParticipantScores)
    End Sub

    Private Sub btnApplyAll_TeamCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_TeamCount.Click
        ApplyAll("TPTeamDisplayCount", g_oSettings.TeamDisplayCount)
    End Sub

    Private Sub btnApplyAll_TeamInclude_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_TeamInclude.Click
        ApplyAll("TPIncludeTeamsWithNegativePoints", g_oSettings.IncludeTeamsWithNegativePoints)
    End Sub

    Private Sub btnApplyAll_TeamScoreCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_TeamScoreCalc.Click
        ApplyAll("TPScoreCalculation_TeamScores", g_oSettings.ScoreCalculation_TeamScores)
    End Sub

    Private Sub btnApplyAll_AnimatedImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyAll_AnimatedImage.Click
        ApplyAll("TPAnimatedImage", g_oSettings.AnimatedImage)
    End Sub

    ''' <summary>
    ''' Passing a new TCSettings to LoadSettings loads whatever values a fresh instance starts with,
    ''' rather than anything the user has changed.
    ''' </summary>
    Public Sub RestoreDefaults() Implements iTTSettingsControl.RestoreDefaults
        Dim objTCSettings As New TCSettings
        LoadSettings(objTCSettings)
    End Sub
   
#End Region

    ''' <summary>
    ''' Returning the current AutoScrollPosition leaves the scroll where it is when a TTGroupBox
    ''' gains focus, so the panel does not jump; other controls keep the base behaviour of scrolling
    ''' into view.
    ''' </summary>
    Protected Overrides Function ScrollToControl(ByVal activeControl As Control) As System.Drawing.Point
        If TypeOf activeControl Is CYVIRO.TTGroupBox Then
            Return Me.AutoScrollPosition
        Else
            Return MyBase.ScrollToControl(activeControl)
        End If
    End Function

    ''' <summary>
    ''' The change is stored in g_oSettings at once; these handlers have no separate save step.
    ''' </summary>
    Private Sub chkIncludeNonResponders_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIncludeNonResponders.CheckedChanged
        g_oSettings.IncludeNonResponders = chkIncludeNonResponders.Checked
    End Sub

    Private Sub chkAutoFormatChart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoFormatChart.CheckedChanged
        g_oSettings.TPAutoFormatChart = chkAutoFormatChart.Checked
    End Sub

    ''' <summary>
    ''' Both the text box and the stored setting are cleared, so the shown path matches the kept
    ''' value.
    ''' </summary>
    Private Sub btnClearSound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSound.Click
        txtCountdownSound.Text = ""
        g_oSettings.CountdownSound = ""
    End Sub

    Private Sub chkOpenConnectionInfoOnPresentationStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOpenConnectionInfoOnPresentationStart.CheckedChanged
        g_oSettings.OpenConnectionInfoOnPresentationStart = Me.chkOpenConnectionInfoOnPresentationStart.Checked
    End Sub


End Class

' Fills the form's test-information panel from a loaded session, keeps a feedback counter and a
' flag for unseen feedback, and opens login polling with participant-list rules chosen by the
' question list's LMS source. It also handles the integrations menu, the timer pause button and
' the ResponseWare menu. UpdateTestInfo either shows the test's name, description, tags, question
' count and version codes, or blanks the panel when given Nothing. When there are no versions it
' moves the description and tags controls up into the space left by the hidden versions row. A
' native HideCaret call hides the caret in text boxes when they get focus.
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports TTUserControls.Classes
Imports Lorvonia.TTSessionLibrary
Imports TorleVia.ControlModule
Imports Turning

Partial Public Class frmMainSelfPaced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passing Nothing, which is the default, puts the panel in its "no test loaded" state.
    ''' </summary>
    Public Sub UpdateTestInfo(Optional ByVal oTest As Lorvonia.TTSessionLibrary.TTSession = Nothing)
        Dim oSB As New Text.StringBuilder

        If oTest IsNot Nothing Then
            Dim intCount As Integer

            Dim oListName As Object = ControlModule.m_QuestionListName

            ' An empty list name is replaced by a single space, so the label never gets empty text
            ' here.
            If oListName = "" Then
                oListName = " "
            End If

            lblTestName.Text = oListName

            If oTest.Description <> "" Then
                txtDescription.Visible = True
            Else
                txtDescription.Visible = False
            End If
            txtDescription.Text = oTest.Description

            ' AllTags(", ") is built twice: once to decide visibility and once for the text.
            If oTest.AllTags(", ") <> "" Then
                tbTags.Visible = True
            Else
                tbTags.Visible = False
            End If

            tbTags.Text = oTest.AllTags(", ")
            lblQuestionsData.Text = oTest.HighestQuestionCount

            If oTest.VersionCount <> 0 Then
                For intCount = 0 To oTest.VersionCount - 2
                    oSB.Append(oTest.Version(intCount).Code & ", ")
                Next
                oSB.Append(oTest.Version(oTest.VersionCount - 1).Code)

                lblVersions.Visible = True
                lblVersionsData.Visible = True
                lblVersionsData.Text = oSB.ToString
                ' The Y positions are multiplied by _scaleFactor.Height so the layout follows the
                ' form's scaling. With a versions row, the description starts at 136 instead of
                ' 83.
                lblDescription.Location = New Point(lblDescription.Location.X, 136 * _scaleFactor.Height)

                txtDescription.Location = New Point(txtDescription.Location.X, 139 * _scaleFactor.Height)

                lblTags.Location = New Point(lblTags.Location.X, 215 * _scaleFactor.Height)

                tbTags.Location = New Point(tbTags.Location.X, 212 * _scaleFactor.Height)
            Else
                lblVersions.Visible = False
                lblVersionsData.Visible = False

                lblDescription.Location = New Point(lblDescription.Location.X, 83 * _scaleFactor.Height)
                txtDescription.Location = New Point(txtDescription.Location.X, 87 * _scaleFactor.Height)
                lblTags.Location = New Point(lblTags.Location.X, 163 * _scaleFactor.Height)
                tbTags.Location = New Point(tbTags.Location.X, 159 * _scaleFactor.Height)
            End If

            ' Puts the caret at the start with nothing selected, so the description does not show
            ' highlighted text.
            txtDescription.Select(0, 0)
        Else
            lblTestName.Text = My.Resources.Localization.NoTestLoaded
            lblVersions.Visible = False

            'Rearrange screen when no data to meaningfully display
            txtDescription.Clear()
            txtDescription.Visible = False
            tbTags.Clear()
            tbTags.Visible = False
            lblQuestionsData.Text = ""
            lblVersionsData.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' Flags new feedback only for a positive increment while the progress monitor is absent,
    ''' disposed, hidden or on a panel other than Feedback. The label is not refreshed here.
    ''' </summary>
    Public Sub IncrementFeedbackCount(ByVal NumberToAdd As Integer)
        iFeedbackCount += NumberToAdd
        If m_ofrmProgress Is Nothing OrElse m_ofrmProgress.IsDisposed OrElse Not m_ofrmProgress.Visible OrElse m_ofrmProgress.CurrentPanel <> frmProgressMonitor.ActivePanel.Feedback Then
            If NumberToAdd > 0 Then
                m_bNewFeedback = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the counter and shows 0 in lblLoginsData.
    ''' </summary>
    Public Sub ClearFeedbackCount()
        iFeedbackCount = 0
        lblLoginsData.Text = iFeedbackCount
    End Sub
    Public Sub UpdateReceiverChannels()
        lblConnectionInfo.Text = ResponseDevices.ConnectionInfo
    End Sub

    Public Function OpenLoginPolling() As Boolean
        ' Any polling already marked open is ended first, so PollTest below starts fresh.
        If bLoginPollingOpen Then
            ResponseDevices.EndPolling()
            bLoginPollingOpen = False
        End If

        bLoginPollingOpen = True

        ' The Acuity and IGOR sources always enforce the participant list and refuse new devices.
        ' Other sources follow the setting, and AcceptNewDevices is always its opposite.
        If m_oSession.QuestionListSource("lmsname") = "Acuity" Then
            m_oSession.ParticipantList.EnforceParticipantList = True
            m_oSession.AcceptNewDevices = False
        ElseIf m_oSession.QuestionListSource("lmsname") = "IGOR" Then
            m_oSession.ParticipantList.EnforceParticipantList = True
            m_oSession.AcceptNewDevices = False
        Else
            m_oSession.ParticipantList.EnforceParticipantList = g_oSettings.TKEnforceParticipantList
            m_oSession.AcceptNewDevices = Not g_oSettings.TKEnforceParticipantList
        End If

        Dim bIsLoggedIn As Boolean = m_LocalSettings.UserIDLogin > 0
        ResponseDevices.PollTest(m_oSession, False)

        ' The result is just SetupResponseWare's result; bLoginPollingOpen stays True even when it
        ' fails.
        If Not ResponseWare.SetupResponseWare(m_oSession, bIsLoggedIn) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' The Win32 HideCaret from user32 takes a window handle. The TextBox overload below calls it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32")> Private Shared Function HideCaret(ByVal hWnd As IntPtr) As Boolean
    End Function

    Public Sub HideCaret(ByVal oTextBox As TextBox)
        If oTextBox Is Nothing Then Exit Sub

        HideCaret(oTextBox.Handle)
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only where it is attached at run time. The sender
    ''' must be a TextBox, or DirectCast throws.
    ''' </summary>
    Private Sub TextField_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        HideCaret(DirectCast(sender, TextBox).Handle)
    End Sub

    ''' <summary>
    ''' Replaces the working session's images folder with a copy of the session's images folder. Any
    ''' failure, including a missing source folder, is ignored.
    ''' </summary>
    Private Sub CopyQuestionListImages()
        If Not IsNothing(m_oSession) Then
            Try
                Dim targetDir = System.IO.Path.Combine(m_WorkingSessionPath, "images")
                DeleteIfExists(targetDir)

                FileIO.FileSystem.CopyDirectory(
                    IO.Path.Combine(m_oSession.WorkingDirectory, "images"),
                    targetDir,
                    True)
            Catch ex As Exception
                'Just ignore it.
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Skipped for offline logins. After the modal dialog, only an ImportTests task loads its
    ''' question and participant lists; the dialog is then disposed.
    ''' </summary>
    Private Sub mnuIntegrations_Click(sender As Object, e As EventArgs) Handles mnuIntegrations.Click
        If Repository.Repository.isOfflineLogin = False Then

            Dim frmOLMS As frmNewLMS = New frmNewLMS()
            frmOLMS.CurrentSession = m_oSession
            frmOLMS.ShowDialog()
            If Not frmOLMS.Task Is Nothing Then
                Select Case frmOLMS.Task.TaskType
                    Case TorleVia.LMS.API.LMSTask.Type.ImportTests
                        LoadTest(frmOLMS.QuestionList, frmOLMS.ParticipantList)
                    Case Else
                    'Nothing.
                End Select
            End If
            frmOLMS.Dispose()
            frmOLMS = Nothing
        End If


    End Sub


    Private Sub btnPauseTimer_Click(sender As Object, e As EventArgs) Handles btnPauseTimer.Click
        If bPauseTimerEnabled = True Then
            ' Toggles pause only when a duration or end time is set and polling is open; otherwise
            ' it sets up the timer.
            If (oTestDuration <> Nothing OrElse oTestEndTime <> Nothing) And ResponseDevices.PollingState = TTPollingState.PollingOpen Then
                PlayPauseTimer()
            Else
                SetTimer()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Keeps the pause button's visibility matched to the add-time button.
    ''' </summary>
    Private Sub btnAddTime_VisibleChanged(sender As Object, e As EventArgs) Handles btnAddTime.VisibleChanged
        btnPauseTimer.Visible = btnAddTime.Visible
    End Sub

    Private Sub mnuResponseWare_Click(sender As Object, e As EventArgs) Handles mnuResponseWare.Click
        g_oResponseSource.ShowResponseWareForm(Turning.Repository.Repository.FIPSEnabled)
    End Sub

    ''' <summary>
    ''' When ResponseWare is no longer available and polling is not closed, its form is hidden and
    ''' the menu is disabled.
    ''' </summary>
    Public Sub ResponseWareEndedCheckDisableResponseWareMenu()
        If g_oResponseSource.HasResponseWare = False AndAlso ResponseDevices.PollingState <> TTPollingState.PollingClosed Then
            If g_oResponseSource.IsResponseWareFormShowing Then
                g_oResponseSource.HideResponseWareForm()
            End If
            mnuResponseWare.Enabled = False
        End If

    End Sub

End Class

' Runs a polling launcher screen hosted as a child of the main form: the user picks a participant
' list and a question list or presentation file, sees the attached receivers and the session
' status, and starts one of three polling modes. The directory listing's selection events write
' the chosen file and its folder into two fields, which the launch and import routines later read.
' Loading the screen builds the course list, configures the file listing and draws the receiver
' labels. Changes to the devices, to the default save location or to the screen's visibility
' trigger redraws or a course-list rebuild.
Imports System.Windows.Forms.Integration
Imports CYVIRO
Imports Turning.Repository
Imports Lorvonia.TTResponseSources
Imports Lorvonia.TTSessionLibrary
Imports SyraTix
Public Class frmPollingManager
    Implements iTTPhoenixChild

    ''' <summary>
    ''' The three launch modes, one for each icon panel's Click handler; LaunchPollingApplication
    ''' branches on this value.
    ''' </summary>
    Private Enum PollingApplication
        POLLING_OPTION_PP
        POLLING_OPTION_AW
        POLLING_OPTION_SP
    End Enum

    ''' <summary>
    ''' The folder that imports go into, with a trailing backslash when it is taken from a file
    ''' path; ImportQL falls back to the repository's question list folder when this is empty.
    ''' </summary>
    Private _currentDirectory As String = ""
    ''' <summary>
    ''' The full path of the selected question list or presentation file, or empty when a folder is
    ''' selected; read by the launch paths and by IsPowerPointPresentation.
    ''' </summary>
    Private _selectedQuestionList As String = ""
    ''' <summary>
    ''' Declared WithEvents so that assigning it in the constructor wires
    ''' oChannelManager_DevicesChanged to the shared channel manager's DevicesChanged event.
    ''' </summary>
    Private WithEvents _channelManager As TTChannelManager
    ''' <summary>
    ''' Both extensions are compared case-insensitively in IsPowerPointPresentation, so ".PPTX" and
    ''' ".Ppt" also count as presentations.
    ''' </summary>
    Private Const POWER_POINT_EXTENSION As String = ".pptx"
    Private Const POWER_POINT_EXTENSION_97_TO_2003 As String = ".ppt"

    Public Sub New()
        InitializeComponent()

        ' These handlers keep _selectedQuestionList and _currentDirectory in step with whatever
        ' the user clicks in the directory tree.
        AddHandler oTtDirectoryListing.QuestionListSelected, AddressOf oTTDirectoryListing_QuestionListSelected
        AddHandler oTtDirectoryListing.DirectorySelected, AddressOf oTTDirectoryListing_DirectorySelected
        AddHandler oTtDirectoryListing.PPTFileSelected, AddressOf oTTDirectoryListing_PPTFileSelected
        ' The repository raises this event when the default save location changes, and the listing
        ' is then refreshed so it shows the new location.
        AddHandler Repository.DefaultSaveLocationChanged, AddressOf DefaultSaveLocationChanged

        ' The form shares the application-wide channel manager rather than owning one; the
        ' assignment also hooks up the WithEvents handler.
        _channelManager = ResponseDevices.m_oChannelManager
    End Sub

    Public Event CloseMe() Implements iTTPhoenixChild.CloseMe
    Public ReadOnly Property HasHelpLink As Boolean Implements CYVIRO.iTTPhoenixChild.HasHelpLink
    Public ReadOnly Property HelpLink As String Implements CYVIRO.iTTPhoenixChild.HelpLink
    Public ReadOnly Property HelpLinkText As String Implements CYVIRO.iTTPhoenixChild.HelpLinkText
    Public Event ShowAltForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowAltForm
    Public Event ShowSubForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements iTTPhoenixChild.ShowSubForm
    Public Event StatusChange(ByVal StateType As CYVIRO.iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements iTTPhoenixChild.StatusChange

    ''' <summary>
    ''' Always returns True, so this screen never blocks the host from closing or switching away.
    ''' </summary>
    Public Function RequestClose() As Boolean Implements iTTPhoenixChild.RequestClose
        Return True
    End Function

    Public Sub StateChange(ByVal stateChange As CYVIRO.iTTPhoenixChild.eTTStateType) Implements iTTPhoenixChild.StateChange
    End Sub

    Private Sub frmPollingManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps the right-hand panel wide enough for the three icon panels;
        ' frmPollingManager_Resize relies on this minimum.
        mainVerticalSplitter.Panel2MinSize = 702
        ' Either condition disables the first launch option. When both hold, the missing add-in
        ' check comes first, so its tooltip is the one shown.
        If Not VallaNor.RegisterAddIn.IsPPTInstalled("") OrElse g_oPipeServer.IsDisabled Then
            If Not VallaNor.RegisterAddIn.IsPPTInstalled("") Then
                ToolTip1.SetToolTip(pbDisabledHelpButton, My.Resources.Localization.PowerPointRequired)
                ToolTip1.SetToolTip(lblDisabledHelp, My.Resources.Localization.PowerPointRequired)
            ElseIf g_oPipeServer.IsDisabled Then
                ToolTip1.SetToolTip(pbDisabledHelpButton, My.Resources.Localization.UnabledToLaunchDraleZaAddin)
                ToolTip1.SetToolTip(lblDisabledHelp, My.Resources.Localization.UnabledToLaunchDraleZaAddin)
            End If

            ' Disabling the panel stops its Click from firing, so LaunchPollingApplication cannot
            ' be reached with the PP option; the help icon and label explain why through their
            ' tooltips.
            pnlTPIcon.Enabled = False
            pbDisabledHelpButton.Visible = True
            lblDisabledHelp.Visible = True
        End If

        ' The course list is filled before the receivers are drawn. None of these steps depends on
        ' another, but all of them need the designer controls created by InitializeComponent.
        InitializeParticipantList()
        InitializeContentList()
        DisplayReceivers()
    End Sub

    Private Sub oTTDirectoryListing_QuestionListSelected(ByVal sFilename As String)
        _selectedQuestionList = sFilename
        ' Keeps everything up to and including the last backslash. For example,
        ' "C:\Lists\quiz.tpqx" gives "C:\Lists\". A name with no backslash gives LastIndexOf -1,
        ' so the length is 0 and the directory becomes empty.
        _currentDirectory = sFilename.Substring(0, sFilename.LastIndexOf("\") + 1)
    End Sub

    Private Sub oTTDirectoryListing_DirectorySelected(ByVal sPath As String)
        _currentDirectory = sPath
        ' Clearing the file means a later launch runs with no question list, and
        ' IsPowerPointPresentation returns False.
        _selectedQuestionList = ""
    End Sub

    ''' <summary>
    ''' Presentation files are stored in the same field as question lists; the launch paths tell
    ''' them apart by extension.
    ''' </summary>
    Private Sub oTTDirectoryListing_PPTFileSelected(ByVal sFilename As String)
        _selectedQuestionList = sFilename
        _currentDirectory = sFilename.Substring(0, sFilename.LastIndexOf("\") + 1)
    End Sub

    Private Sub InitializeParticipantList()
        PopulateCourses()
    End Sub

    Private Sub InitializeContentList()
        ' Configures the listing as a read-only picker that also shows presentation files, then
        ' refreshes it so the settings take effect.
        oTtDirectoryListing.AllowDrop = False
        oTtDirectoryListing.DisplayControls = False
        oTtDirectoryListing.CanModify = False
        oTtDirectoryListing.DisplayPPTFiles = True
        oTtDirectoryListing.DisplayNone = True

        oTtDirectoryListing.Update()
    End Sub

    Private Sub LaunchPollingApplication(ByVal pollingApp As PollingApplication)
        ' Static makes this value persist across calls on this form instance. It starts as
        ' DateTime.MinValue, so the first launch is never throttled, and it is updated only after
        ' a successful PP launch.
        Static laststarttime As DateTime = Nothing

        ' Only the PP option is throttled. A second click within 5 seconds of a successful launch
        ' returns silently; for example, a launch at 10:00:00 followed by a click at 10:00:03
        ' gives a difference of 3 seconds, so that click is ignored.
        If (pollingApp = PollingApplication.POLLING_OPTION_PP) Then
            Dim diff As TimeSpan = Now - laststarttime
            If (diff.TotalSeconds < 5) Then
                Return
            End If
        End If

        ' If the main form reports open tab content, nothing is launched. This check runs before
        ' any course or file is examined.
        If g_frmMainNew.IsTabContentOpen(True, True) Then
            Return
        End If

        Dim selectedCourse As TTCourseInfo = Nothing
        ' Anonymous overrides any list selection. Index 0 is the placeholder text that
        ' PopulateCourses adds first, so it maps to Repository.Auto; any other index holds a
        ' TTCourseInfo object.
        If chkAnonymous.Checked Then
            selectedCourse = Repository.Anonymous
        Else
            If lbxCourses.SelectedIndex = 0 Then
                selectedCourse = Repository.Auto
            Else
                selectedCourse = DirectCast(lbxCourses.SelectedItem, TTCourseInfo)
            End If
        End If

        ' Takes a local copy of the field; the SP branch still reads the field directly for its
        ' load and its error message.
        Dim selectedQuestionList As String = _selectedQuestionList

        Select Case pollingApp
            Case PollingApplication.POLLING_OPTION_PP
                ' Only .tpqx files are test-loaded here. An empty selection or a presentation file
                ' goes straight on to the launch, and the third argument True is passed as in the
                ' AW path.
                If selectedQuestionList <> "" AndAlso selectedQuestionList.EndsWith(".tpqx", StringComparison.CurrentCultureIgnoreCase) Then
                    Dim oSession As TTSession = Repository.LoadQuestionListFile(selectedQuestionList, Repository.WorkingQuestionListPath, True)
                    If oSession Is Nothing Then
                        Repository.DisplayCorruptedFileMessage(selectedQuestionList)
                        Return
                    End If
                End If

                ' A pending language change stops the launch until the application restarts; the
                ' check comes after the file validation, so a corrupt file is reported first.
                If g_oSettings.LanguageChanged Then
                    TTMsgBox.ShowForm(My.Resources.Localization.RestartDraleZaBeforePowerPoint, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                    Return
                End If

                ' Registration runs on every launch, before the main form is hidden.
                VallaNor.RegisterAddIn.RegisterTP()

                g_frmMainNew.Hide()

                ' When the launch fails, the main form comes back at once. On success it stays
                ' hidden, and the timestamp feeds the 5-second throttle above.
                If Not Common.LaunchPPT(selectedQuestionList, selectedCourse) Then
                    g_frmMainNew.Show()
                Else
                    laststarttime = Now
                End If
            Case PollingApplication.POLLING_OPTION_AW

                ' Presentation files are rejected for this mode. Any other non-empty selection, of
                ' whatever extension, must load, or the corrupted-file message is shown.
                If IsPowerPointPresentation() Then
                    TTMsgBox.ShowForm(My.Resources.Localization.PowerPointPresentationsRequirePowerPoint, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                    Return
                End If


                If selectedQuestionList <> "" Then
                    Dim oSession As TTSession = Repository.LoadQuestionListFile(selectedQuestionList, Repository.WorkingQuestionListPath, True)
                    If oSession Is Nothing Then
                        Repository.DisplayCorruptedFileMessage(selectedQuestionList)
                        Return
                    End If
                End If

                ' The steps after Show run once it returns: post-run handling, then switching the
                ' main form back to this screen and showing it again.
                g_frmMainNew.Hide()
                TPAWShowBar.Show(selectedQuestionList, selectedCourse, g_oSettings, ResponseDevices.m_oResponseSource)
                Common.AfterPollingApplication()
                g_frmMainNew.ShowPollingManager()
                g_frmMainNew.Show()

            Case PollingApplication.POLLING_OPTION_SP
                If IsPowerPointPresentation() Then
                    TTMsgBox.ShowForm(My.Resources.Localization.PowerPointPresentationsRequirePowerPoint, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                    Return
                End If

                ' Loads with False as the third argument, unlike the other two modes. The result
                ' may be Nothing, including when nothing is selected.
                Dim oSession As TTSession = Repository.LoadQuestionListFile(_selectedQuestionList, Repository.WorkingQuestionListPath, False)

                ' Checks run in order and only the first failure is reported: load failure,
                ' non-.tpqx extension, missing file, over the size limits, no questions. An empty
                ' selection fails none of them and falls through to the Else branch.
                If selectedQuestionList <> "" AndAlso oSession Is Nothing Then
                    Repository.DisplayCorruptedFileMessage(_selectedQuestionList)
                ElseIf selectedQuestionList <> "" AndAlso Not selectedQuestionList.EndsWith(".tpqx", StringComparison.CurrentCultureIgnoreCase) Then
                    TTMsgBox.ShowForm(My.Resources.Localization.NotValidSelfPaced, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                ElseIf selectedQuestionList <> "" AndAlso Not IO.File.Exists(selectedQuestionList) Then
                    TTMsgBox.ShowForm(My.Resources.Localization.ContentNotFound, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                ElseIf selectedQuestionList <> "" AndAlso Not IsValidQuestionCount(oSession, False) Then
                    TTMsgBox.ShowForm(My.Resources.Localization.ContentOverSelfPacedLimits, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                ElseIf selectedQuestionList <> "" AndAlso Not HasValidVersions(oSession) Then
                    TTMsgBox.ShowForm(My.Resources.Localization.NoQuestionsToPoll, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                Else
                    Dim continueToSelfPaced As Boolean = True
                    ' With no RF receivers or no question list, the user must confirm with OK to
                    ' continue. Cancel, or any other result, skips the launch, but the main form
                    ' is still shown below.
                    If ResponseDevices.m_oResponseSource.ChannelManager.RFReceivers.Count <= 0 OrElse selectedQuestionList = "" Then
                        If TTMsgBox.ShowForm(My.Resources.Localization.MissingQuestionListOrReceiver, MsgBoxStyle.OkCancel, My.Resources.Localization.SelfPacedPolling, Nothing, My.Resources.Localization.ContinueToSelfPaced) <> Windows.Forms.DialogResult.OK Then 'Missing question list or receiver
                            continueToSelfPaced = False
                        End If
                    End If

                    If continueToSelfPaced Then
                        g_frmMainNew.Hide()
                        TorleVia.TKShowBar.Show(selectedQuestionList, selectedCourse, g_oSettings, ResponseDevices.m_oResponseSource)
                        Common.AfterPollingApplication()
                    End If
                End If

                ' Runs on every SP outcome, including after an error message, so the main form is
                ' visible again whatever happened.
                g_frmMainNew.Show()
        End Select
    End Sub

    Private Function HasValidSelfPacedDevices() As Boolean

        ' True when at least one RF receiver is attached; IR receivers are not counted.
        If ResponseDevices.m_oChannelManager.RFReceivers.Count > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns False for Nothing. A session with versions passes if any one version has at least
    ''' one question; for example, versions with 0, 0 and 3 questions pass. A session without
    ''' versions returns True without counting its questions.
    ''' </summary>
    Private Function HasValidVersions(ByVal session As TTSession) As Boolean

        If IsNothing(session) Then Return False

        If session.HasVersions Then
            For i As Integer = 0 To session.VersionCount - 1
                If session.Version(i).QuestionCount > 0 Then
                    Return True
                End If
            Next
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Limits are at most 250 questions and at most 50 true/false questions, checked per version
    ''' when versions exist, otherwise on the whole session. For example, 250 questions pass and 251
    ''' fail; 51 true/false questions fail even in a short list. Nothing also fails.
    ''' </summary>
    Private Function IsValidQuestionCount(ByVal session As TTSession, Optional ByVal allowAnonymousQuestions As Boolean = True) As Boolean

        If IsNothing(session) Then Return False

        If session.HasVersions Then
            For i As Integer = 0 To session.VersionCount - 1
                If session.Version(i).QuestionCount > 250 Then
                    Return False
                End If

                If Common.TrueFalseCount(session.Version(i)) > 50 Then
                    Return False
                End If
            Next

        Else
            If session.QuestionCount > 250 Then
                Return False
            End If

            If Common.TrueFalseCount(session) > 50 Then
                Return False
            End If

        End If


        Return True

    End Function

    ''' <summary>
    ''' Shows a message naming the list's source, taken from its "lmsname" entry, and returns True
    ''' for read-only lists; Nothing returns False without a message.
    ''' </summary>
    Private Function IsReadOnlyQuestionList(ByVal questionList As TTSession) As Boolean
        If IsNothing(questionList) Then Return False
        If questionList.IsReadOnly Then
            TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.XQuestionListsProhibited, questionList.QuestionListSource("lmsname")), MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return True
        End If
        Return False
    End Function

    Private Function IsPowerPointPresentation() As Boolean

        ' GetExtension includes the dot, so for "deck.PPTX" it gives ".PPTX", which matches
        ' ".pptx" ignoring case. An empty selection gives "", which matches neither extension.
        Dim sExtension As String = IO.Path.GetExtension(_selectedQuestionList)

        If Not String.Equals(sExtension, POWER_POINT_EXTENSION, StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(sExtension, POWER_POINT_EXTENSION_97_TO_2003, StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If

        Return True
    End Function


    Private Sub DisplayReceivers()
        Dim nLeft As Integer = 0
        ' The old labels are copied out before Clear so they can be disposed afterwards, since
        ' Clear only removes them from the panel.
        Dim oOldLabels(pnlChannels.Controls.Count - 1) As Control
        pnlChannels.Controls.CopyTo(oOldLabels, 0)

        pnlChannels.Controls.Clear()
        For Each oOldLabel As Control In oOldLabels
            oOldLabel.Dispose()
        Next
        ' With no receivers of either kind, a single clickable "no receiver" label is shown along
        ' with the disconnected image, and the method stops there.
        If _channelManager.IRReceivers.Count = 0 AndAlso _
           _channelManager.RFReceivers.Count = 0 Then
            Dim oNoReceiver As New Label
            oNoReceiver.Name = "lblNoReceiver"
            oNoReceiver.Text = My.Resources.Localization.NoReceiver
            oNoReceiver.Location = New Point(4, 7)
            oNoReceiver.AutoSize = True
            oNoReceiver.Font = New Font("Tahoma", 8, FontStyle.Underline)
            oNoReceiver.BackColor = Color.Transparent
            oNoReceiver.ForeColor = Color.White
            oNoReceiver.Cursor = Cursors.Hand
            AddHandler oNoReceiver.Click, AddressOf ChannelClicked
            pnlChannels.Controls.Add(oNoReceiver)
            pbReceiver.Image = My.Resources.ReceiverDisconnected
            Exit Sub
        End If

        Dim i As Integer = 0

        ' At most ten RF receivers are drawn (i = 0 to 9). Each label is spaced 23 pixels apart
        ' from x = 4, because nLeft stays 0.
        For i = 0 To _channelManager.RFReceivers.Count - 1
            If i > 9 Then
                Exit For
            End If

            Dim oReceiver As New Label
            oReceiver.Name = "lblReceiver" & i

            oReceiver.Text = CStr(_channelManager.RFReceivers.Item(i).Channel)
            ' A comma is appended when another label follows, either a further RF receiver or the
            ' IR label. For example, RF channels 5 and 12 with an IR receiver read "5," "12,"
            ' "IR".
            If i < _channelManager.RFReceivers.Count - 1 OrElse _
               _channelManager.IRReceivers.Count > 0 Then
                oReceiver.Text &= ","
            End If
            oReceiver.Location = New Point(4 + nLeft + (i * 23), 7)
            oReceiver.AutoSize = True
            oReceiver.Font = New Font("Tahoma", 8, FontStyle.Underline)
            oReceiver.BackColor = Color.Transparent
            oReceiver.ForeColor = Color.White
            oReceiver.Cursor = Cursors.Hand
            AddHandler oReceiver.Click, AddressOf ChannelClicked
            pnlChannels.Controls.Add(oReceiver)
        Next

        ' After the loop, i equals the number of RF labels drawn. The IR label therefore lands
        ' just after them; with 3 RF receivers the labels sit at x = 4, 27 and 50, and the IR
        ' label at x = 73.
        If _channelManager.IRReceivers.Count > 0 Then
            Dim oReceiver As New Label
            oReceiver.Name = "lblReceiverIr"
            oReceiver.Text = My.Resources.Localization.IR
            oReceiver.Location = New Point(4 + nLeft + (i * 23), 7)
            oReceiver.AutoSize = True
            oReceiver.Font = New Font("Tahoma", 8, FontStyle.Underline)
            oReceiver.BackColor = Color.Transparent
            oReceiver.ForeColor = Color.White
            oReceiver.Cursor = Cursors.Hand
            AddHandler oReceiver.Click, AddressOf ChannelClicked
            pnlChannels.Controls.Add(oReceiver)
        End If

        pbReceiver.Image = My.Resources.ReceiverConnected

    End Sub

    ''' <summary>
    ''' Device changes redraw the receiver labels and refresh the session text together.
    ''' </summary>
    Private Sub oChannelManager_DevicesChanged() Handles _channelManager.DevicesChanged
        DisplayReceivers()
        UpdateSessionId()
    End Sub

    ''' <summary>
    ''' Every receiver label, including the "no receiver" one, opens the connection settings.
    ''' </summary>
    Private Sub ChannelClicked(ByVal sender As Object, ByVal e As EventArgs)
        g_oSettings.DisplayConnectionInfoSettings()
    End Sub

    Private Sub lblSessionId_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblSessionId.Click
        ResponseDevices.m_oResponseSource.ShowResponseWareForm(Repository.FIPSEnabled)
    End Sub

    ''' <summary>
    ''' Owner-draws each course row as an icon followed by its text. Index -1 arrives when there is
    ''' nothing to draw, so it is skipped.
    ''' </summary>
    Private Sub lbxCourses_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lbxCourses.DrawItem
        If e.Index < 0 Then Exit Sub

        Dim oNewBrush As New SolidBrush(lbxCourses.ForeColor)
        Dim imgParticipantsIcon As Bitmap = My.Resources.ParticipantsIcon
        ' The text starts 4 pixels after the icon's width; the icon is drawn at x = 2 inside the
        ' row.
        Dim rcText As New Rectangle(e.Bounds.X + imgParticipantsIcon.Width + 4, e.Bounds.Y + 1, e.Bounds.Width - imgParticipantsIcon.Width - 4, e.Bounds.Height - 1)
        Dim rcImage As New Rectangle(2, e.Bounds.Y + 1, imgParticipantsIcon.Width, imgParticipantsIcon.Height)
        Dim oSF As New StringFormat
        oSF.Alignment = StringAlignment.Near
        oSF.LineAlignment = StringAlignment.Center

        ' Greys the list background and text while the list is disabled, which happens when
        ' Anonymous is checked.
        If lbxCourses.Enabled Then
            lbxCourses.BackColor = Color.White
        Else
            lbxCourses.BackColor = Color.FromArgb(223, 223, 223)
            oNewBrush.Color = Color.FromArgb(120, 120, 120)
        End If
        e.DrawBackground()
        e.Graphics.DrawImage(imgParticipantsIcon, rcImage)
        e.Graphics.DrawString(lbxCourses.Items(e.Index).ToString(), e.Font, oNewBrush, rcText, oSF)

        ' The brush, the bitmap taken from resources and the string format are created on every
        ' draw, so they are released here.
        oNewBrush.Dispose()
        imgParticipantsIcon.Dispose()
        oSF.Dispose()
    End Sub

    ''' <summary>
    ''' Shows a message and returns True while the main form has a question list open for editing;
    ''' callers then abort.
    ''' </summary>
    Private Function EditingQuestionList() As Boolean
        If Not g_frmMainNew Is Nothing AndAlso g_frmMainNew.EditingQuestionList Then
            TTMsgBox.ShowForm(My.Resources.Localization.CloseOpenQuestionLists, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return True
        End If
        Return False
    End Function

    Private Sub btnNewContent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewContent.Click
        If Not g_frmMainNew Is Nothing AndAlso Not g_frmMainNew.IsDisposed AndAlso Not EditingQuestionList() Then
            g_frmMainNew.ShowContentManagerTab(True)
        End If
    End Sub

    Private Sub mnuImportQuestionList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuImportQuestionList.Click
        ImportQL("Question List File|*.tpqx;*.tpq;*.tky")
        oTtDirectoryListing.Update()
    End Sub

    Private Sub mnuImportQuestionPoint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuImportQuestionPoint.Click
        ImportQL("QuestionPoint File|*.tqz")
        oTtDirectoryListing.Update()
    End Sub

    ''' <summary>
    ''' Shows the open dialog with the caller's filter and imports the picked file into
    ''' _currentDirectory, falling back to the repository folder when no tree item is selected or no
    ''' directory is known.
    ''' </summary>
    Private Sub ImportQL(ByVal sFilter As String)
        Dim doConvert As Boolean = True

        dlgOpenQuestionList.Filter = sFilter
        If dlgOpenQuestionList.ShowDialog = Windows.Forms.DialogResult.OK Then
            If oTtDirectoryListing.tvwDirectoryListing.SelectedItem Is Nothing OrElse _currentDirectory = "" Then
                _currentDirectory = Repository.QuestionListDirectory
            End If
            ' Files that are not .tpqx ask for conversion first. Answering No cancels the import;
            ' any other answer continues.
            If Not dlgOpenQuestionList.FileName.EndsWith(".tpqx", StringComparison.CurrentCultureIgnoreCase) AndAlso TTMsgBox.ShowForm(My.Resources.Localization.FileConversionPrompt, MsgBoxStyle.YesNo, "DraleZa", Nothing, "OK") = Windows.Forms.DialogResult.No Then
                doConvert = False
            End If
            ' The listing refreshes here only when the import returns an object; the menu handlers
            ' refresh it again regardless.
            If doConvert AndAlso Not FileIO.ImportQuestionList(dlgOpenQuestionList.FileName, _currentDirectory, True, "", True) Is Nothing Then
                oTtDirectoryListing.Update()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guard as EditingQuestionList, but for participant lists.
    ''' </summary>
    Private Function EditingParticipantList() As Boolean
        If Not g_frmMainNew Is Nothing AndAlso g_frmMainNew.EditingParticipantList Then
            TTMsgBox.ShowForm(My.Resources.Localization.CloseOpenParticipantLists, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Return True
        End If
        Return False
    End Function

    Private Sub btnNewPList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not g_frmMainNew Is Nothing AndAlso Not g_frmMainNew.IsDisposed AndAlso Not EditingParticipantList() Then
            g_frmMainNew.ShowDataManagerTab(True)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the course list after the import so the new list can be selected straight away.
    ''' </summary>
    Private Sub btnImportPList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not g_frmMainNew Is Nothing AndAlso Not EditingParticipantList() Then
            g_frmMainNew.ImportPList()
            PopulateCourses()
        End If
    End Sub

    Private Sub mnuSession_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSession.Click
        If Not g_frmMainNew Is Nothing Then
            g_frmMainNew.ImportSession()
            PopulateCourses()
        End If
    End Sub

    ''' <summary>
    ''' Checking Anonymous disables the list and clears its selection. Unchecking re-enables it and
    ''' selects index 0, the Auto entry, so LaunchPollingApplication always finds an index to use.
    ''' </summary>
    Private Sub chkAnonymous_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAnonymous.CheckedChanged
        If chkAnonymous.Checked Then
            lbxCourses.Enabled = False
            lbxCourses.SelectedIndex = -1
        Else
            lbxCourses.Enabled = True
            lbxCourses.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the list as the Auto placeholder followed by every active course that is not a
    ''' special one. It remembers the previously selected course and reselects it when the same
    ''' object comes back from the repository.
    ''' </summary>
    Public Sub PopulateCourses()
        Dim oNotValid As TTCourseInfo = Nothing
        Dim oCourse As TTCourseInfo
        Dim oSortType As Repository.RepositorySortType

        ' Only a TTCourseInfo is remembered; the Auto placeholder string is not, so that case
        ' falls back to index 0.
        If Not lbxCourses.SelectedItem Is Nothing AndAlso _
            TypeOf (lbxCourses.SelectedItem) Is TTCourseInfo Then
            oNotValid = DirectCast(lbxCourses.SelectedItem, TTCourseInfo)
        End If

        ' BeginUpdate and EndUpdate hold off redraws while the items are cleared and re-added.
        lbxCourses.BeginUpdate()
        lbxCourses.Items.Clear()
        lbxCourses.Items.Add(My.Resources.Localization._Auto)
        oSortType = Repository.SortedBy
        For Each oCourse In Repository.ActiveCourses
            If Not oCourse.IsSpecialCourse Then
                lbxCourses.Items.Add(oCourse)
            End If
            If Not oNotValid Is Nothing AndAlso oNotValid Is oCourse Then
                lbxCourses.SelectedItem = lbxCourses.Items.Item(lbxCourses.Items.Count - 1)
            End If
        Next
        ' If nothing was reselected, for example because the old course is no longer active, Auto
        ' is selected.
        If lbxCourses.SelectedItem Is Nothing Then
            lbxCourses.SelectedIndex = 0
        End If
        DrawHorizontalScroll(lbxCourses)
        lbxCourses.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sets the scrollable width to the widest item's measured text plus 30 pixels; for example, a
    ''' widest item of 180 pixels gives 210.
    ''' </summary>
    Private Sub DrawHorizontalScroll(ByVal oList As ListBox)
        Dim oGraphics As Graphics = oList.CreateGraphics
        Dim horizontalWidth As Integer = 0
        Dim stringWidth As Integer = 0
        For Each s As Object In oList.Items
            stringWidth = CInt(oGraphics.MeasureString(s.ToString, oList.Font).Width)
            If stringWidth > horizontalWidth Then
                horizontalWidth = stringWidth
            End If
        Next
        oGraphics.Dispose()
        oList.HorizontalExtent = horizontalWidth + 30 'adding some room for end of string...
    End Sub

    ''' <summary>
    ''' Shows the session ID and the connected image when the response source reports a connection,
    ''' and otherwise a click-to-connect prompt; the label's Click opens the connection form.
    ''' </summary>
    Public Sub UpdateSessionId()
        If ResponseDevices.m_oResponseSource.RWWConnected Then
            lblSessionId.Text = ResponseDevices.m_oResponseSource.SessionID
            pbResponseWare.Image = My.Resources.ResponseWareConnected
        Else
            lblSessionId.Text = My.Resources.Localization.ClickToConnect
            pbResponseWare.Image = My.Resources.ResponseWareDisconnected
        End If
    End Sub

    ''' <summary>
    ''' Called when the host shows this screen again, so courses added or changed on other screens
    ''' appear here.
    ''' </summary>
    Public Sub ShowingAgain() Implements CYVIRO.iTTPhoenixChild.ShowingAgain
        PopulateCourses()
    End Sub

    Private Sub DefaultSaveLocationChanged()
        oTtDirectoryListing.Update()
    End Sub

    Private Sub pnlTPIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPIcon.Click
        LaunchPollingApplication(PollingApplication.POLLING_OPTION_PP)
    End Sub

    Private Sub pnlTPAWIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPAWIcon.Click
        LaunchPollingApplication(PollingApplication.POLLING_OPTION_AW)
    End Sub

    Private Sub pnlTKIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTKIcon.Click
        LaunchPollingApplication(PollingApplication.POLLING_OPTION_SP)
    End Sub

    ''' <summary>
    ''' Hovering any icon swaps all three panel backgrounds to a set that belongs to that icon;
    ''' leaving any icon restores the three normal images.
    ''' </summary>
    Private Sub pnlTPIcon_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPIcon.MouseEnter
        pnlTPIcon.BackgroundImage = My.Resources.tp_hoverstate_01
        pnlTPAWIcon.BackgroundImage = My.Resources.tp_hoverstate_02
        pnlTKIcon.BackgroundImage = My.Resources.tp_hoverstate_03
    End Sub

    Private Sub pnlTPAWIcon_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPAWIcon.MouseEnter
        pnlTPIcon.BackgroundImage = My.Resources.tpaw_hoverstate_01
        pnlTPAWIcon.BackgroundImage = My.Resources.tpaw_hoverstate_02
        pnlTKIcon.BackgroundImage = My.Resources.tpaw_hoverstate_03
    End Sub

    Private Sub pnlTKIcon_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTKIcon.MouseEnter
        pnlTPIcon.BackgroundImage = My.Resources.selfpaced_hoverstate_01
        pnlTPAWIcon.BackgroundImage = My.Resources.selfpaced_hoverstate_02
        pnlTKIcon.BackgroundImage = My.Resources.selfpaced_hoverstate_03
    End Sub

    Private Sub pnlTPIcon_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPIcon.MouseLeave
        pnlTPIcon.BackgroundImage = My.Resources.TP_upstate
        pnlTPAWIcon.BackgroundImage = My.Resources.TPAW_upstate
        pnlTKIcon.BackgroundImage = My.Resources.Selfpaced_upstate
    End Sub

    Private Sub pnlTPAWIcon_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPAWIcon.MouseLeave
        pnlTPIcon.BackgroundImage = My.Resources.TP_upstate
        pnlTPAWIcon.BackgroundImage = My.Resources.TPAW_upstate
        pnlTKIcon.BackgroundImage = My.Resources.Selfpaced_upstate
    End Sub

    Private Sub pnlTKIcon_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTKIcon.MouseLeave
        pnlTPIcon.BackgroundImage = My.Resources.TP_upstate
        pnlTPAWIcon.BackgroundImage = My.Resources.TPAW_upstate
        pnlTKIcon.BackgroundImage = My.Resources.Selfpaced_upstate
    End Sub

    ''' <summary>
    ''' Pressing an icon swaps only that panel's image to its pressed state.
    ''' </summary>
    Private Sub pnlTPIcon_MouseDown(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPIcon.MouseDown
        pnlTPIcon.BackgroundImage = My.Resources.tp_downstate
    End Sub

    Private Sub pnlTPAWIcon_MouseDown(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTPAWIcon.MouseDown
        pnlTPAWIcon.BackgroundImage = My.Resources.tpaw_downstate
    End Sub

    Private Sub pnlTKIcon_MouseDown(ByVal sender As Object, ByVal e As EventArgs) Handles pnlTKIcon.MouseDown
        pnlTKIcon.BackgroundImage = My.Resources.selfpaced_downstate
    End Sub


    ''' <summary>
    ''' Draws the title and a grey description at fixed positions under the icon. If the localized
    ''' title has exactly one "®", the text is split there: the mark is drawn in a 7-point font, and
    ''' the second part is placed 10 pixels after the first part's measured width.
    ''' </summary>
    Private Sub pnlTPIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTPIcon.Paint
        MyBase.OnPaint(e)

        Dim oFont As New System.Drawing.Font(Me.Font.FontFamily, 10, Drawing.FontStyle.Bold)
        Dim iWidth As Integer

        Dim sSplitString() As String = Split(My.Resources.Localization.PowerPointPolling, "®")
        If sSplitString.Length = 2 Then
            e.Graphics.DrawString(sSplitString(0), oFont, Brushes.Black, New PointF(20.0F, 317.0F))
            iWidth = CInt(e.Graphics.MeasureString(sSplitString(0), oFont, 300, Drawing.StringFormat.GenericTypographic).Width) 'PowerPoint Polling 
            Using oSmallFont As New Font(Me.Font.FontFamily, 7, Drawing.FontStyle.Bold)
                e.Graphics.DrawString("®", oSmallFont, Drawing.Brushes.Black, New PointF(20 + iWidth, 316.0F))
            End Using
            e.Graphics.DrawString(sSplitString(1), oFont, Brushes.Black, New PointF(30 + iWidth, 317.0F)) 'Power Point Polling
        Else
            e.Graphics.DrawString(My.Resources.Localization.PowerPointPolling, oFont, Brushes.Black, New RectangleF(20.0F, 317.0F, 186.0F, 16.0F))
        End If
        e.Graphics.DrawString(My.Resources.Localization.DraleZaAddinDescription, oFont, Brushes.DimGray, New RectangleF(20.0F, 341.0F, 195.0F, 140.0F))
        oFont.Dispose()
    End Sub

    Private Sub pnlTPAWIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTPAWIcon.Paint
        MyBase.OnPaint(e)

        Dim oFont As New System.Drawing.Font(Me.Font.FontFamily, 10, Drawing.FontStyle.Bold)
        e.Graphics.DrawString(My.Resources.Localization.AnywherePolling, oFont, Brushes.Black, New RectangleF(21.0F, 317.0F, 172.0F, 16.0F))
        e.Graphics.DrawString(My.Resources.Localization.AnywhereDescription, oFont, Brushes.DimGray, New RectangleF(20.0F, 341.0F, 195.0F, 140.0F))
        oFont.Dispose()
    End Sub

    Private Sub pnlTKIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlTKIcon.Paint
        MyBase.OnPaint(e)

        Dim oFont As New System.Drawing.Font(Me.Font.FontFamily, 10, Drawing.FontStyle.Bold)
        e.Graphics.DrawString(My.Resources.Localization.SelfPacedPolling, oFont, Brushes.Black, New RectangleF(23.0F, 317.0F, 192.0F, 16.0F))
        e.Graphics.DrawString(My.Resources.Localization.SelfPacedDescription, oFont, Brushes.DimGray, New RectangleF(20.0F, 341.0F, 195.0F, 140.0F))
        oFont.Dispose()
    End Sub

    Public Sub DisplayHelp() Implements CYVIRO.iTTPhoenixChild.DisplayHelp
        TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.Polling)
    End Sub

    ''' <summary>
    ''' When the right panel is held at its minimum width, each resize moves the splitter left by
    ''' one pixel, as long as the left panel stays above its minimum plus one.
    ''' </summary>
    Private Sub frmPollingManager_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If mainVerticalSplitter.Panel2.Width = mainVerticalSplitter.Panel2MinSize AndAlso _
           mainVerticalSplitter.SplitterDistance > mainVerticalSplitter.Panel1MinSize + 1 Then
            mainVerticalSplitter.SplitterDistance -= 1
        End If
    End Sub

    ''' <summary>
    ''' These extra MouseDown handlers do nothing; the same events are also handled by the earlier
    ''' handlers that set the pressed images.
    ''' </summary>
    Private Sub pnlTKIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTKIcon.MouseDown
    End Sub

    Private Sub pnlTPAWIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTPAWIcon.MouseDown
    End Sub

    Private Sub pnlTPIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlTPIcon.MouseDown
    End Sub
End Class

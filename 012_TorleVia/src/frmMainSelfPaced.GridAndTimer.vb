' Keeps a participant grid in step with the session's participants and runs a countdown that can
' end polling. Queued participants are drained on a grid timer tick, and each is either removed or
' upserted into the DataTable bound to dgvParticipants. oGridMap links participant keys to
' DataRows so updates reuse rows, and the Status column holds PNG bytes chosen from submit status
' and polling state. The timer half shares oTestDuration and oTestEndTime: a duration loses one
' second per oTimer tick, while an end time is compared with the clock. UpdatePartGrid rebuilds
' the table and map, so it has to run before incremental updates can find their rows.
Imports System.IO
Imports Lorvonia.TTSessionLibrary

Partial Public Class frmMainSelfPaced
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Countdown ticker. SetTimer, PlayPauseTimer and CalculateTimeRemaining start and stop it, and
    ''' bTimerCounting mirrors whether it runs.
    ''' </summary>
    Private WithEvents oTimer As Timer
    ''' <summary>
    ''' Hold-repeat timer for the add/remove time buttons. Each MouseDown creates a new one with a
    ''' 400 ms interval, and MouseUp stops it.
    ''' </summary>
    Private WithEvents oHoldTimer As Timer

#Region " GRID METHODS "

    ''' <summary>
    ''' Acts only when exactly one row is selected. The device ID comes from the bound DataRowView.
    ''' The device is cleared only if a responder exists, its test state is above Unknown, and the
    ''' user answers Yes.
    ''' </summary>
    Private Sub mnuClearTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClearTest.Click
        If dgvParticipants.SelectedRows.Count <> 1 Then Exit Sub
        Dim sDeviceID As String = CType(dgvParticipants.SelectedRows(0).DataBoundItem, DataRowView)("DeviceId")
        Dim oResp As TTResponder = ControlModule.m_oSession.Responder(sDeviceID)
        If Not oResp Is Nothing Then
            If oResp.TestState > TTResponder.TTTestState.Unknown Then
                If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.ClearTestWarning, MsgBoxStyle.YesNo, Nothing, Nothing, "OK") = DialogResult.Yes Then
                    ClearDeviceOut(sDeviceID)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The context menu opens only when one row is selected, polling is open and the device ID is
    ''' shorter than seven characters. Every other case cancels the opening.
    ''' </summary>
    Private Sub mnuClient_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuClient.Opening
        If dgvParticipants.SelectedRows.Count = 1 AndAlso PollingState = TTPollingState.PollingOpen Then
            Dim sDeviceID As String = CType(dgvParticipants.SelectedRows(0).DataBoundItem, DataRowView)("DeviceId")
            If sDeviceID.Length < 7 Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Empties the whole queue on each tick. Nothing entries are dequeued and skipped. DoEvents
    ''' lets other pending UI events run between participants.
    ''' </summary>
    Private Sub oUpdateGridTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles oUpdateGridTimer.Tick

        While qParticipants.Count > 0
            Dim oPart As TTParticipant = qParticipants.Dequeue()
            Dim dTimeStamp As DateTime = DateAndTime.Now()
            If Not oPart Is Nothing Then
                ' A NoSubmit participant is logged out and its device unregistered. The row is
                ' then dropped only when the participant has no ID, so a named participant stays
                ' listed with its status refreshed.
                If CheckRemoveParticipant(oPart) Then
                    ProcessLogoutCount(oPart)
                    RemoveDeviceIDFromParticipantList(oPart)
                    If String.IsNullOrEmpty(oPart.ID) Then
                        RemoveParticipantFromGrid(oPart)
                    Else
                        AddParticipantToGrid(oPart)
                    End If
                Else
                    AddParticipantToGrid(oPart)
                End If
                Application.DoEvents()
            End If
        End While


    End Sub

    ''' <summary>
    ''' Removing the DataRow from ParticipantData also removes the bound grid row. Dropping the map
    ''' entry makes a later AddParticipantToGrid create a fresh row. For an unknown key nothing is
    ''' removed, but the completed-tests label is still refreshed unless a rebuild is running.
    ''' </summary>
    Public Sub RemoveParticipantFromGrid(oPart As TTParticipant)
        If oPart Is Nothing Then Exit Sub
        If oGridMap.ContainsKey(oPart.Key) Then
            Dim oRow = oGridMap(oPart.Key)

            ParticipantData.Rows.Remove(oRow)
            oGridMap.Remove(oPart.Key)
        End If
        If bInitializingParticipantGrid = False Then
            lblTestsReceivedData.Text = My.Resources.Localization.CompletedTests + " " + CStr(m_oSession.CompletedTests)
        End If

    End Sub

    ''' <summary>
    ''' Upserts by key. A mapped row is reused; otherwise a row of five empty strings is appended
    ''' and mapped, with the sixth (Status) column filled below. Columns are written by index, so
    ''' they must match the order set in InitializeParticipantData.
    ''' </summary>
    Public Sub AddParticipantToGrid(oPart As TTParticipant)

        If oPart Is Nothing Then Exit Sub

        Dim oRow As DataRow
        If oGridMap.ContainsKey(oPart.Key) Then
            oRow = oGridMap(oPart.Key)
        Else
            oRow = ParticipantData.Rows.Add("", "", "", "", "")
            oGridMap.Add(oPart.Key, oRow)
        End If
        oRow(0) = oPart.ID
        ' AndAlso binds tighter than OrElse, so the device ID is shown when an assigned ID is
        ' non-empty, or when DeviceCount is 1. For example, no assigned ID with two devices leaves
        ' the cell blank.
        If oPart.AssignedDeviceID IsNot Nothing AndAlso oPart.AssignedDeviceID.Length > 0 OrElse _
              oPart.DeviceCount = 1 Then
            oRow(1) = ValidateString(GetParticipantDeviceID(oPart))
        Else
            oRow(1) = ""
        End If
        oRow(2) = ValidateString(oPart.FirstName)
        oRow(3) = ValidateString(oPart.LastName)
        oRow(4) = ValidateString(oPart.Userinfo)
        ' The grid row bound to this table row is looked up, so the tooltip lands on the right
        ' row in any sort order. A row the grid does not show yet gets no tooltip.
        Dim iIndex As Integer = FindGridRowIndex(oRow)
        ' FindGridRowIndex returns Rows.Count when the row is not found, which sends Nothing and
        ' skips the tooltip.
        If iIndex < dgvParticipants.Rows.Count Then
            oRow(5) = GetReceivedStatusImage(oPart, dgvParticipants.Rows(iIndex))
        Else
            oRow(5) = GetReceivedStatusImage(oPart, Nothing)
        End If

        ' During UpdatePartGrid the flag is True, so the label is set once at the end instead of
        ' once per participant.
        If bInitializingParticipantGrid = False Then
            lblTestsReceivedData.Text = My.Resources.Localization.CompletedTests + " " + CStr(m_oSession.CompletedTests)
        End If

    End Sub

    ''' <summary>
    ''' Searches by DataRow identity through each grid row's DataRowView, so it works under any
    ''' sort. It returns Rows.Count, one past the last valid index, as the not-found value. The scan
    ''' is linear, so a full rebuild costs a scan per participant.
    ''' </summary>
    Private Function FindGridRowIndex(oRow As DataRow) As Integer
        For i As Integer = 0 To dgvParticipants.Rows.Count - 1
            Dim oView As DataRowView = TryCast(dgvParticipants.Rows(i).DataBoundItem, DataRowView)
            If oView IsNot Nothing AndAlso oView.Row Is oRow Then Return i
        Next
        Return dgvParticipants.Rows.Count
    End Function

    ''' <summary>
    ''' Only NoSubmit makes a participant a removal candidate. Every other submit status keeps its
    ''' row.
    ''' </summary>
    Private Function CheckRemoveParticipant(oPart As TTParticipant) As Boolean
        If oPart.TestSubmitStatus = TTSubmitStatus.NoSubmit Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Leaves the registration in place when the device ID, after PublicMethods.LTrimZeros, is in
    ''' oPListExistingDeviceIDs. Otherwise it looks up the list entry by the untrimmed ID and
    ''' unregisters it when one is found.
    ''' </summary>
    Private Sub RemoveDeviceIDFromParticipantList(oPart As TTParticipant)
        Dim sDeviceID As String = GetParticipantDeviceID(oPart)
        If Not ControlModule.m_ofrmMain.oPListExistingDeviceIDs.Contains(PublicMethods.LTrimZeros(sDeviceID)) Then
            Dim oPListPart = ControlModule.m_oSession.ParticipantList.Participants(sDeviceID)
            If Not oPListPart Is Nothing Then
                oPListPart.Unregister(sDeviceID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same branching as GetReceivedStatusImage but returns the numeric code instead of an
    ''' image. Every status other than the three tested returns 0.
    ''' </summary>
    Private Function GetReceivedStatus(ByVal oParticipant As TTParticipant) As Integer
        'null  = 0 , has not responded
        '1     = submitted and upon refresh kept one or more valid responses
        '2     = submitted but upon refresh no valid responses were kept
        '3     = has a device assigned
        '4     = polling is running

        If oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitValid Then
            Return 1
        ElseIf oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitInvalid Then
            Return 2
        ElseIf oParticipant.TestSubmitStatus = TTSubmitStatus.InProgress Then
            If ResponseDevices.PollingState = TTPollingState.AcceptingLogins Then
                Return 3
            Else
                Return 4
            End If
        Else
            'No Test Data
            Return 0
        End If


    End Function

    ''' <summary>
    ''' Encodes one ImageList picture as PNG bytes for the byte[] Status column. SubmitValid uses
    ''' ilComplete image 1 and SubmitInvalid uses ilInvalid image 1. InProgress uses ilComplete
    ''' image 3 while accepting logins and image 4 otherwise; any other status uses image 0.
    ''' Tooltips are set only when a grid row is passed, and the SubmitInvalid branch leaves the
    ''' cell's existing tooltip unchanged.
    ''' </summary>
    Private Function GetReceivedStatusImage(ByVal oParticipant As TTParticipant, dRow As DataGridViewRow) As Byte()

        'null  = 0 , has not responded
        '1     = submitted and upon refresh kept one or more valid responses
        '2     = submitted but upon refresh no valid responses were kept
        '3     = has a device assigned
        '4     = polling is running

        If oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitValid Then
            Dim imgReceived As Image = ilComplete.Images(1)
            Dim stream As MemoryStream = Nothing
            Dim imgbytesComplete() As Byte = Nothing
            If imgbytesComplete Is Nothing Then
                stream = New MemoryStream()
                imgReceived.Save(stream, Drawing.Imaging.ImageFormat.Png)
                imgbytesComplete = stream.ToArray()
            End If
            If dRow IsNot Nothing Then
                dRow.Cells(5).ToolTipText = My.Resources.Localization.TestReceived
            End If
            Return imgbytesComplete
        ElseIf oParticipant.TestSubmitStatus = TTSubmitStatus.SubmitInvalid Then
            Dim imgInvalid As Image = ilInvalid.Images(1)
            Dim stream As MemoryStream = Nothing
            Dim imgbytesInvalid() As Byte = Nothing
            If imgbytesInvalid Is Nothing Then
                stream = New MemoryStream()
                imgInvalid.Save(stream, Drawing.Imaging.ImageFormat.Png)
                imgbytesInvalid = stream.ToArray()
            End If
            Return imgbytesInvalid

        ElseIf oParticipant.TestSubmitStatus = TTSubmitStatus.InProgress Then
            If ResponseDevices.PollingState = TTPollingState.AcceptingLogins Then
                Dim imgLogin As Image = ilComplete.Images(3)
                Dim stream As MemoryStream = Nothing
                Dim imgbytesLogin() As Byte = Nothing
                If imgbytesLogin Is Nothing Then
                    stream = New MemoryStream()
                    imgLogin.Save(stream, Drawing.Imaging.ImageFormat.Png)
                    imgbytesLogin = stream.ToArray()
                End If
                If dRow IsNot Nothing Then
                    dRow.Cells(5).ToolTipText = My.Resources.Localization.LoggedIn
                End If
                ' Drawing an InProgress row also counts a login. ProcessLoginCount ignores IDs
                ' already listed, so redrawing the same row does not raise the count.
                ProcessLoginCount(oParticipant)

                Return imgbytesLogin

            Else
                Dim imgInProgress As Image = ilComplete.Images(4)
                Dim stream As MemoryStream = Nothing
                Dim imgbytesProgress() As Byte = Nothing
                If imgbytesProgress Is Nothing Then
                    stream = New MemoryStream()
                    imgInProgress.Save(stream, Drawing.Imaging.ImageFormat.Png)
                    imgbytesProgress = stream.ToArray()
                End If
                If dRow IsNot Nothing Then
                    dRow.Cells(5).ToolTipText = My.Resources.Localization.InProgress
                End If
                ' Same login side effect as the accepting-logins branch, so participants still
                ' show up in the login count once polling has moved on.
                ProcessLoginCount(oParticipant)
                Return imgbytesProgress
            End If
        Else
            ' Any remaining status, NoSubmit included, shows the empty image and clears the
            ' tooltip.
            Dim imgStatusEmpty As Image = ilComplete.Images(0)
            Dim stream As MemoryStream = Nothing
            Dim imgbytesEmpty() As Byte = Nothing
            If imgbytesEmpty Is Nothing Then
                stream = New MemoryStream()
                imgStatusEmpty.Save(stream, Drawing.Imaging.ImageFormat.Png)
                imgbytesEmpty = stream.ToArray()
            End If
            If dRow IsNot Nothing Then
                dRow.Cells(5).ToolTipText = ""
            End If
            Return imgbytesEmpty
        End If

    End Function

    ''' <summary>
    ''' The sort is cleared before the columns are dropped, so the view does not keep a sort on a
    ''' column that no longer exists. Four of the columns get no type and so default to String.
    ''' Status is Byte() so the grid renders it as an image column, and AddParticipantToGrid relies
    ''' on this column order.
    ''' </summary>
    Private Sub InitializeParticipantData()

        ParticipantData.DefaultView.Sort = ""
        ParticipantData.Columns.Clear()
        ParticipantData.Rows.Clear()

        ParticipantData.Columns.Add("ParticipantID", Type.GetType("System.String"))
        ParticipantData.Columns.Add("DeviceID")
        ParticipantData.Columns.Add("FirstName")
        ParticipantData.Columns.Add("LastName")
        ParticipantData.Columns.Add("UserID")
        ParticipantData.Columns.Add("Status", Type.GetType("System.Byte[]"))

    End Sub

    ''' <summary>
    ''' Rebuilds everything: the group heading, the table schema, the key map and one row per
    ''' participant, then binds and lays out the grid. The map must be cleared together with the
    ''' table, because the old DataRows no longer belong to it.
    ''' </summary>
    Private Sub UpdatePartGrid()
        bInitializingParticipantGrid = True

        If m_oSession.IsAnonymous = True Then
            gbPartList.Text = My.Resources.Localization.AnonymousList
        ElseIf m_oSession.IsAutoList Or m_oSession.ParticipantList.Name = "" Then
            gbPartList.Text = My.Resources.Localization.AutoList
        Else
            Dim sListname As String = m_oSession.ParticipantList.Name
            ' Long names are cut for the heading. For example, a 75-character name becomes its
            ' first 60 characters followed by "..." and five spaces.
            If sListname.Length > 60 Then
                sListname = sListname.Substring(0, 60)
                sListname += "...     "
            End If
            gbPartList.Text = sListname

        End If

        InitializeParticipantData()

        oGridMap.Clear()
        For Each oPart As TTParticipant In m_oSession.ParticipantList.Participants
            AddParticipantToGrid(oPart)
        Next

        dgvParticipants.DataSource = ParticipantData
        ' Layout is applied only once the grid has generated at least six columns. Column 0, the
        ' participant ID, is hidden, and indices 1 to 5 follow the table's column order.
        If dgvParticipants.ColumnCount >= 6 Then

            dgvParticipants.Columns(0).Visible = False
            dgvParticipants.Columns(1).Width = 90
            dgvParticipants.Columns(1).HeaderText = My.Resources.Localization.DeviceID
            dgvParticipants.Columns(2).Width = 86
            dgvParticipants.Columns(2).HeaderText = My.Resources.Localization.FirstName
            dgvParticipants.Columns(3).Width = 86
            dgvParticipants.Columns(3).HeaderText = My.Resources.Localization.LastName
            dgvParticipants.Columns(4).Width = 69
            dgvParticipants.Columns(4).HeaderText = My.Resources.Localization.UserId
            dgvParticipants.Columns(5).Width = 50
            dgvParticipants.Columns(5).HeaderText = My.Resources.Localization.Status

            dgvParticipants.Columns(5).SortMode = DataGridViewColumnSortMode.Automatic


        End If
        lblTestsReceivedData.Text = My.Resources.Localization.CompletedTests + " " + CStr(m_oSession.CompletedTests)
        bInitializingParticipantGrid = False

    End Sub

    ''' <summary>
    ''' Tracks distinct logins in aLogins. The key is the assigned device ID, or the anonymous name
    ''' in anonymous sessions, which must match the key ProcessLogoutCount uses. iLoggedIn is the
    ''' array length and changes only when a new key is added.
    ''' </summary>
    Private Sub ProcessLoginCount(ByVal Participant As TTParticipant)
        Dim bAlreadyListed As Boolean = False
        Dim iLastIndex As Integer
        Dim iIndex As Integer
        Dim sDeviceID As String
        sDeviceID = Participant.AssignedDeviceID
        If (m_oSession.IsAnonymous) Then
            sDeviceID = Participant.AnonymousName
        End If
        If Not aLogins Is Nothing Then
            For b As Integer = 0 To UBound(aLogins)
                If aLogins(b) = sDeviceID Then
                    bAlreadyListed = True
                    Exit For
                End If
            Next b
            ' iLastIndex holds the upper bound, which is -1 for an empty list, so the new slot is
            ' always at Length. For example, with 3 logins UBound is 2, the new index is 3 and the
            ' count becomes 4.
            iLastIndex = UBound(aLogins)
        Else
            ' Starts with a zero-length array, so the append below yields a one-element array.
            ReDim aLogins(-1)
            iLastIndex = -1
        End If
        If bAlreadyListed = False Then
            iIndex = iLastIndex + 1
            ReDim Preserve aLogins(iIndex)
            aLogins(iIndex) = sDeviceID
            iLoggedIn = aLogins.Length
        End If

        lblLoginsData.Text = iLoggedIn
    End Sub

    ''' <summary>
    ''' Uses the same key as ProcessLoginCount. ArrayList.Remove drops only the first match, which
    ''' is enough because logins are added without duplicates. The label is refreshed even when the
    ''' key was not listed.
    ''' </summary>
    Private Sub ProcessLogoutCount(ByVal Participant As TTParticipant)
        Dim bRemove As Boolean = False
        Dim sDeviceID As String
        sDeviceID = Participant.AssignedDeviceID
        If (m_oSession.IsAnonymous) Then
            sDeviceID = Participant.AnonymousName
        End If
        If Not aLogins Is Nothing Then
            For b As Integer = 0 To UBound(aLogins)
                If aLogins(b) = sDeviceID Then
                    bRemove = True
                    Exit For
                End If
            Next b
        End If
        If bRemove = True Then

            Dim aList As New ArrayList(aLogins)
            aList.Remove(sDeviceID)
            aLogins = aList.ToArray(GetType(String))
            iLoggedIn = aLogins.Length
        End If

        lblLoginsData.Text = iLoggedIn
    End Sub

    ''' <summary>
    ''' Handles right-clicks on data rows only; RowIndex -1 is the header. The clicked row is
    ''' selected so mnuClient_Opening and Clear Test read it. e.Location is relative to the cell, so
    ''' the cell's display origin is added to place the menu in grid coordinates. Any exception just
    ''' leaves the menu unshown.
    ''' </summary>
    Private Sub dgvParticipants_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvParticipants.CellMouseClick
        If e.RowIndex = -1 OrElse e.Button <> MouseButtons.Right Then Exit Sub

        Try
            dgvParticipants.Rows(e.RowIndex).Selected = True
            Dim oCell As Rectangle = dgvParticipants.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
            mnuClient.Show(dgvParticipants, oCell.Location + e.Location)
        Catch ex As Exception
            Return
        End Try

    End Sub

    ''' <summary>
    ''' Returns True at the first row whose cell Tag in that column differs from "NOTRECEIVED". An
    ''' empty grid returns False.
    ''' </summary>
    Private Function ColumnContainsData(ColumnIndex As Integer) As Boolean
        For row = 0 To dgvParticipants.Rows.Count - 1
            If dgvParticipants.Rows(row).Cells(ColumnIndex).Tag <> "NOTRECEIVED" Then
                Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region " TIMER METHODS "

    ''' <summary>
    ''' Applies the frmTimer dialog only when the user confirms with OK. bStopPollingOnTimerEnd is
    ''' reset to True on every call, so by default a running countdown ends polling when it runs
    ''' out.
    ''' </summary>
    Private Sub SetTimer()
        bStopPollingOnTimerEnd = True
        Dim ofrmTimer As New frmTimer
        If ofrmTimer.ShowDialog = Windows.Forms.DialogResult.OK Then

            If PollingState = TTPollingState.AcceptingLogins Or PollingState = TTPollingState.PollingClosed Then

                ' For a DateTime, Nothing means DateTime.MinValue. An end time already in the past
                ' is dropped here, so it falls through to the no-time display.
                If oTestEndTime <> Nothing Then
                    If oTestEndTime < DateAndTime.Now() Then
                        oTestEndTime = Nothing
                        bTimerSet = False
                    End If
                End If

                If oTestEndTime <> Nothing Then

                    lblTime.Font = New Drawing.Font("Segoe UI", 22, FontStyle.Regular)
                    Dim sEndTime As String = oTestEndTime.ToLongTimeString
                    ' Drops everything after the last space of the long time text. For example,
                    ' "10:30:00 AM" becomes "10:30:00".
                    If sEndTime.LastIndexOf(" ") >= 0 Then
                        sEndTime = sEndTime.Remove(sEndTime.LastIndexOf(" "))
                    End If
                    lblTime.Text = DisplayString(My.Resources.Localization.EndTimeColon, sEndTime)
                    lblCompactTime.Font = lblTime.Font
                    lblCompactTime.Text = lblTime.Text
                    SetTimerControls(oTestDuration <> Nothing)

                Else
                    CalculateTimeRemaining()

                End If
                picTimer.Image = My.Resources.timer_64
                btnSetTimer.Image = My.Resources.timer_32
            ElseIf PollingState = TTPollingState.PollingOpen Then
                'Polling running and timer button is play/pause.
                'If polling was started with the timer it will also stop with timer

                If oTestDuration = Nothing And oTestEndTime = Nothing Then
                    bStopPollingOnTimerEnd = False
                End If

                CalculateTimeRemaining()
                SetTimerControls(oTestDuration <> Nothing)
                ' Counting starts if it was already running or the dialog reports that the user
                ' committed.
                If bTimerCounting OrElse ofrmTimer.UserCommitted Then
                    bTimerCounting = True
                    oTimer.Start()
                    btnPauseTimer.Image = My.Resources.PauseTimer2
                Else
                    bTimerCounting = False
                End If
                btnSetTimer.Image = My.Resources.PauseTimer
                ' While polling is open, an end-time countdown cannot be paused or changed from
                ' the button or icon.
                If oTestEndTime <> Nothing Then
                    btnSetTimer.Enabled = False
                    bPauseTimerEnabled = False
                    picTimer.Image = My.Resources.PauseTimerDisabled_Large
                Else
                    btnSetTimer.Enabled = True
                    bPauseTimerEnabled = True
                    picTimer.Image = My.Resources.PauseTimerNormal_Large
                End If
            End If

            ' If the dialog left no time at all, the idle icons and enabled state are restored
            ' whatever the polling state.
            If oTestDuration = Nothing AndAlso oTestEndTime = Nothing Then
                btnSetTimer.Image = My.Resources.timer_32
                btnSetTimer.Enabled = True
                picTimer.Image = My.Resources.timer_64
                bPauseTimerEnabled = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Redraws the remaining time and handles expiry. For a TimeSpan, Nothing means TimeSpan.Zero,
    ''' so a zero duration counts as unset. Only the Hours, Minutes and Seconds components are
    ''' shown; AddTime keeps a duration below one day.
    ''' </summary>
    Friend Sub CalculateTimeRemaining()
        Dim sHours As String
        Dim sMinutes As String
        Dim sSeconds As String

        If oTestDuration <> Nothing Then
            sHours = PadTimeString(oTestDuration.Hours)
            sMinutes = PadTimeString(oTestDuration.Minutes)
            sSeconds = PadTimeString(oTestDuration.Seconds)
            lblTime.Text = DisplayString(My.Resources.Localization.TimeRemaining, sHours, sMinutes, sSeconds)
            ' Reaching zero only clears the duration; the timer keeps running. On the next tick
            ' the else branch stops it and, if bStopPollingOnTimerEnd is set and polling is open,
            ' calls TogglePolling.
            If oTestDuration.Hours <= 0 AndAlso oTestDuration.Minutes <= 0 AndAlso oTestDuration.Seconds <= 0 Then
                oTestDuration = Nothing
                btnSetTimer.Image = My.Resources.timer_32
                picTimer.Image = My.Resources.timer_64
                btnSetTimer.Enabled = True
                bPauseTimerEnabled = True
            ElseIf oTestDuration.Hours = 0 AndAlso oTestDuration.Minutes = 0 AndAlso oTestDuration.Seconds > 0 Then
                lblTime.Font = New Drawing.Font(lblTime.Font.FontFamily, lblTime.Font.Size, FontStyle.Bold)
                lblCompactTime.Font = New Drawing.Font(lblCompactTime.Font.FontFamily, lblCompactTime.Font.Size, FontStyle.Bold)
            ElseIf oTestDuration.Hours > 0 OrElse oTestDuration.Minutes > 0 Then
                lblTime.Font = New Drawing.Font(lblTime.Font.FontFamily, lblTime.Font.Size, FontStyle.Regular)
                lblCompactTime.Font = New Drawing.Font(lblCompactTime.Font.FontFamily, lblCompactTime.Font.Size, FontStyle.Regular)
            End If
        ElseIf oTestEndTime <> Nothing Then
            Dim oTimeLeft As New TimeSpan()
            ' Time left is recomputed from the clock on each call, so pausing oTimer only stops
            ' the redraw, not the approach of the end time.
            oTimeLeft = oTestEndTime.Subtract(DateAndTime.Now())
            sHours = PadTimeString(oTimeLeft.Hours)
            sMinutes = PadTimeString(oTimeLeft.Minutes)
            sSeconds = PadTimeString(oTimeLeft.Seconds)
            lblTime.Text = DisplayString(My.Resources.Localization.TimeRemaining, sHours, sMinutes, sSeconds)
            If oTimeLeft.Hours <= 0 AndAlso oTimeLeft.Minutes <= 0 AndAlso oTimeLeft.Seconds <= 0 Then
                oTestEndTime = Nothing
                btnSetTimer.Image = My.Resources.timer_32
                picTimer.Image = My.Resources.timer_64
                btnSetTimer.Enabled = True
                bPauseTimerEnabled = True
                ' On expiry an end-time countdown calls TogglePolling whenever it was counting,
                ' without checking bStopPollingOnTimerEnd.
                If bTimerCounting Then
                    oTimer.Stop()
                    bTimerCounting = False
                    TogglePolling()
                End If
            ElseIf oTimeLeft.Hours = 0 AndAlso oTimeLeft.Minutes = 0 AndAlso oTimeLeft.Seconds > 0 Then
                lblTime.Font = New Drawing.Font(lblTime.Font.FontFamily, lblTime.Font.Size, FontStyle.Bold)
                lblCompactTime.Font = New Drawing.Font(lblCompactTime.Font.FontFamily, lblCompactTime.Font.Size, FontStyle.Bold)
            ElseIf oTimeLeft.Hours > 0 OrElse oTimeLeft.Minutes > 0 Then
                lblTime.Font = New Drawing.Font(lblTime.Font.FontFamily, lblTime.Font.Size, FontStyle.Regular)
                lblCompactTime.Font = New Drawing.Font(lblCompactTime.Font.FontFamily, lblCompactTime.Font.Size, FontStyle.Regular)
            End If
        Else
            lblTime.Text = My.Resources.Localization.NoTime
            lblTime.Font = New Drawing.Font(lblTime.Font.FontFamily, lblTime.Font.Size, FontStyle.Regular)
            lblCompactTime.Font = New Drawing.Font(lblCompactTime.Font.FontFamily, lblCompactTime.Font.Size, FontStyle.Regular)

            btnAddTime.Visible = False
            btnRemoveTime.Visible = False
            btnAddTimeCompact.Visible = False
            btnRemoveTimeCompact.Visible = False
            btnSetTimer.Image = My.Resources.timer_32
            picTimer.Image = My.Resources.timer_64
            btnSetTimer.Enabled = True
            bPauseTimerEnabled = True
            If bTimerCounting Then
                oTimer.Stop()
                bTimerCounting = False
                If bStopPollingOnTimerEnd AndAlso PollingState = TTPollingState.PollingOpen Then
                    TogglePolling()
                End If
            End If
        End If
        lblCompactTime.Text = lblTime.Text

        ' Add/remove buttons appear only for a duration countdown; end times cannot be adjusted.
        SetTimerControls(oTestDuration <> Nothing)

    End Sub

    ''' <summary>
    ''' Integer arguments arrive as their text. A single digit gets a leading zero, so 7 becomes
    ''' "07", and an empty string becomes "00".
    ''' </summary>
    Private Function PadTimeString(sTime As String) As String
        If sTime.Length = 0 Then
            'Timer button is only set for X hours or minutes and should not contain seconds.
            Return "00"
        ElseIf sTime.Length = 1 Then
            'Single digit min
            Return "0" + sTime
        Else
            Return sTime
        End If
    End Function

    Private Sub oTimer_Tick(sender As Object, e As EventArgs) Handles oTimer.Tick

        ' Only duration mode holds state to decrement; end-time mode reads the clock in
        ' CalculateTimeRemaining.
        If oTestDuration <> Nothing Then
            oTestDuration = oTestDuration.Subtract(New TimeSpan(0, 0, 1))
        End If
        CalculateTimeRemaining()
    End Sub

    Private Sub btnSetTimer_ButtonClicked() Handles btnSetTimer.Click
        ' While polling is open and any time is set, the button acts as play/pause; otherwise it
        ' opens the timer dialog.
        If (oTestDuration <> Nothing OrElse oTestEndTime <> Nothing) And PollingState = TTPollingState.PollingOpen Then
            PlayPauseTimer()
        Else
            SetTimer()
        End If

    End Sub

    Private Sub pnlTime_Click(sender As Object, e As EventArgs) Handles pnlTime.Click, pnlTimer.Click, gbCompactTime.Click, lblTime.Click, lblCompactTime.Click

        ' Panel and label clicks pause only a duration countdown. They open the dialog only while
        ' accepting logins or closed, so an end-time countdown during open polling ignores them.
        If oTestDuration <> Nothing And PollingState = TTPollingState.PollingOpen Then
            PlayPauseTimer()
        ElseIf PollingState = TTPollingState.AcceptingLogins Or PollingState = TTPollingState.PollingClosed Then
            SetTimer()
        End If

    End Sub

    Private Sub picTimer_Click(sender As Object, e As EventArgs) Handles picTimer.Click
        ' Disabled while an end-time countdown runs during open polling, as set in SetTimer.
        If bPauseTimerEnabled = False Then
            Exit Sub
        End If
        If (oTestDuration <> Nothing OrElse oTestEndTime <> Nothing) And PollingState = TTPollingState.PollingOpen Then
            PlayPauseTimer()
        Else
            SetTimer()
        End If
    End Sub

    Private Sub SetTimerControls(bVisible As Boolean)
        btnAddTime.Visible = bVisible
        btnRemoveTime.Visible = bVisible
        btnAddTimeCompact.Visible = bVisible
        btnRemoveTimeCompact.Visible = bVisible
    End Sub

    Private Sub AddTime(Optional Length As Integer = 1)
        If oTestDuration <> Nothing Then
            ' Clamps the duration below one day. With the default one minute, 23:58:59 becomes
            ' 23:59:59, and 23:59:30 is clamped to 23:59:59.
            If oTestDuration <= New TimeSpan(23, 58, 59) Then
                oTestDuration = oTestDuration.Add(New TimeSpan(0, Length, 0))
                CalculateTimeRemaining()
            Else
                oTestDuration = New TimeSpan(23, 59, 59)
                CalculateTimeRemaining()
            End If
        End If
    End Sub

    Private Sub RemoveTime(Optional Length As Integer = 1)
        If oTestDuration <> Nothing Then
            ' From one minute up, the minutes are subtracted; for example, 0:01:20 becomes
            ' 0:00:20. Below a minute the duration is cleared, and CalculateTimeRemaining then
            ' takes the no-time branch, which stops the timer and may end polling.
            If oTestDuration >= New TimeSpan(0, 1, 0) Then
                oTestDuration = oTestDuration.Subtract(New TimeSpan(0, Length, 0))
                CalculateTimeRemaining()
            Else
                oTestDuration = Nothing
                CalculateTimeRemaining()
            End If
        End If
    End Sub

    Public Sub PlayPauseTimer()

        ' Pausing shows the start icons and resuming shows the pause icons. The flag flips after
        ' the branch, so the branch tests the state before the click.
        If bTimerCounting Then
            oTimer.Stop()
            picTimer.Image = My.Resources.startPoll_64
            btnSetTimer.Image = My.Resources.startPoll_32
            btnPauseTimer.Image = My.Resources.PlayTime
        Else
            oTimer.Start()
            picTimer.Image = My.Resources.PauseTimerNormal_Large
            btnSetTimer.Image = My.Resources.PauseTimer
            btnPauseTimer.Image = My.Resources.PauseTimer2
        End If
        bTimerCounting = Not bTimerCounting 'Toggles timer state
    End Sub

#End Region

#Region " TIME UP/DOWN BUTTON METHODS "

    ''' <summary>
    ''' Applies one step at once and then starts the hold timer. bAddingTime records that a hold
    ''' should add time.
    ''' </summary>
    Private Sub btnAddTime_MouseDown(sender As Object, e As MouseEventArgs) Handles btnAddTime.MouseDown, btnAddTimeCompact.MouseDown
        bAddingTime = True
        AddTime()
        oHoldTimer = New Timer
        oHoldTimer.Interval = 400
        oHoldTimer.Start()

    End Sub

    ''' <summary>
    ''' Stops repeating and resets the hold flag and timestamp, so the next press starts fresh.
    ''' </summary>
    Private Sub btnAddTime_MouseUp(sender As Object, e As MouseEventArgs) Handles btnAddTime.MouseUp, btnAddTimeCompact.MouseUp
        bButtonHeldLong = False
        oHoldTimer.Stop()
        oHoldStamp = Nothing
    End Sub

#Region " Remove Time Button "

    ''' <summary>
    ''' Same as adding, but bAddingTime is False, so a hold removes time.
    ''' </summary>
    Private Sub btnRemoveTime_MouseDown(sender As Object, e As MouseEventArgs) Handles btnRemoveTime.MouseDown, btnRemoveTimeCompact.MouseDown
        bAddingTime = False
        RemoveTime()
        oHoldTimer = New Timer
        oHoldTimer.Interval = 400
        oHoldTimer.Start()
    End Sub

    ''' <summary>
    ''' Mirrors the add button's release: the hold timer stops and the hold state resets.
    ''' </summary>
    Private Sub btnRemoveTime_MouseUp(sender As Object, e As MouseEventArgs) Handles btnRemoveTime.MouseUp, btnRemoveTimeCompact.MouseUp
        bButtonHeldLong = False
        oHoldTimer.Stop()
        oHoldStamp = Nothing
    End Sub

#End Region

#End Region

End Class

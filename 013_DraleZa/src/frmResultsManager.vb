''' <summary>
''' Shows a course's results as a grid with one row per participant and a score/attendance column
''' pair per session, lets the user override points in place, and keeps each row's totals, percent,
''' benchmark difference and performance scale up to date. ShowCourse rebuilds the whole grid. It
''' clears the grid and the three lookups, adds the session columns and nine summary columns, then
''' adds the participant rows, the unassigned-devices section and the removed-participants section,
''' and finally sorts by name. Rows carry their participant in Tag, session cells carry their grade
''' entry, and session columns carry their session metadata; the selection handlers read these tags
''' to tell the side pane what to display and to fill the header labels. Edits go from the cell
''' editor through RecordPoints into the grade entries and come back through
''' UpdateParticipantTotals, while the public Update and Remove methods let other code refresh
''' single rows or columns by ID or session GUID.
''' </summary>
Friend Class frmResultsManager
    Implements CYVIRO.iTTPhoenixChild

    Friend _Course As Turning.Repository.TTCourse

    ''' <summary>
    ''' Image drawn near the top-right corner of a name cell that has error text; see
    ''' gradesTable_CellPainting.
    ''' </summary>
    Private m_ErrOverlay As Image = My.Resources.error_overlay
    ''' <summary>
    ''' Holds the TextBox the grid shows while a cell is edited, captured in EditingControlShowing,
    ''' so its KeyPress and LostFocus handlers can filter and normalise the typed number.
    ''' </summary>
    Private WithEvents oCellEditor As TextBox
    ''' <summary>
    ''' Session score columns are named with this prefix plus the session's 1-based position, e.g.
    ''' "s3" for the third session, and attendance columns use "sa" the same way, e.g. "sa3". Every
    ''' "sa" name also starts with "s", so code that tells the two apart must test the attendance
    ''' prefix first.
    ''' </summary>
    Friend Const SESSION_COL_PREFIX As String = "s"
    Friend Const ATTENDANCE_COL_PREFIX As String = "sa"
    ''' <summary>
    ''' Text shown in a session cell that has no grade entry, or that has a regular entry whose
    ''' score is not overridden. Sorting puts it after numeric values, and RecordPoints treats it as
    ''' a request to clear an override.
    ''' </summary>
    Friend Const NOVALUE As String = "-"
    Private Const COL_NAME As String = "colName"
    Private Const COL_ATTENDANCE As String = "colAttendance"
    Private Const COL_ATTENDANCEPOSSIBLE As String = "colAttendancePossible"
    Private Const COL_PERFORMANCE As String = "colPerformance"
    Private Const COL_PERFORMANCEPOSSIBLE As String = "colPerformancePossible"
    Private Const COL_BENCHMARK As String = "colBenchmark"
    Private Const COL_TOTAL As String = "colTotal"
    Private Const COL_INDEX As String = "colIndex"
    Private Const COL_PERCENT As String = "colPercent"
    Private Const COL_POSSIBLE As String = "colPossible"

    ''' <summary>
    ''' kTotalColor backs every read-only column made by AddColumn and the name column, while
    ''' kExcludedColor marks the column pair of a session that is excluded from totals.
    ''' </summary>
    Private kExcludedColor As Color = Color.LightGray
    Private kTotalColor As Color = Color.FromArgb(242, 241, 224)
    Private kSectionColor As Color = Color.FromArgb(255, 30, 30, 30)
    Private kSectionHighlightColor As Color = Color.Black
    Private kNameColor As Color = Color.FromArgb(242, 241, 224)
    Private kHightLightColor As Color = Color.FromArgb(251, 219, 192)
    Private kPositiveColor As Color = Color.LightGreen
    Private kNegativeColor As Color = Color.Salmon

    ''' <summary>
    ''' Maps a participant's ID to its row, or the device ID to the row when the participant has no
    ''' ID (an unassigned device). AddParticipant and UpdateRow fill it; ShowCourse and
    ''' RemoveParticipant clear entries.
    ''' </summary>
    Friend oRowLookup As New SortedList(Of String, DataGridViewRow)
    ''' <summary>
    ''' These map a session's RepositoryGUID to its score column and, in the _Att list, to its
    ''' attendance column, so UpdateSession, SelectSession and AddManualColumn can find columns
    ''' without knowing their position.
    ''' </summary>
    Private oColumnLookup As New SortedList(Of Guid, DataGridViewColumn)
    Private oColumnLookup_Att As New SortedList(Of Guid, DataGridViewColumn)
    ''' <summary>
    ''' The "Unassigned Devices" section header row, kept so UpdateUnassignedState can hide it when
    ''' the course has no unassigned devices.
    ''' </summary>
    Private oUnassigned As DataGridViewRow
    ''' <summary>
    ''' Set only by SessionSelected and reset at the start of every SelectionChanged, so it is
    ''' non-Nothing only while a whole session column is selected; cmnuData_Opening enables the
    ''' session export from it.
    ''' </summary>
    Private oSelectedSession As Lorvonia.TTSessionLibrary.TTSessionMetaData = Nothing

    Public Event CloseMe() Implements CYVIRO.iTTPhoenixChild.CloseMe
    Public ReadOnly Property HasHelpLink As Boolean Implements CYVIRO.iTTPhoenixChild.HasHelpLink
    Public ReadOnly Property HelpLink As String Implements CYVIRO.iTTPhoenixChild.HelpLink
    Public ReadOnly Property HelpLinkText As String Implements CYVIRO.iTTPhoenixChild.HelpLinkText
    Public Event ShowAltForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements CYVIRO.iTTPhoenixChild.ShowAltForm
    Public Event ShowSubForm(ByVal oNewForm As CYVIRO.iTTPhoenixChild) Implements CYVIRO.iTTPhoenixChild.ShowSubForm
    Public Event StatusChange(ByVal StateType As CYVIRO.iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements CYVIRO.iTTPhoenixChild.StatusChange

    ''' <summary>
    ''' Applies the option pane's check boxes to the grid's summary columns, stores each choice in
    ''' the settings, and then shows or hides the per-session columns by name prefix.
    ''' </summary>
    Public Sub UpdateColumnsShown()
        oRMGrid.Columns(COL_ATTENDANCE).Visible = oRMPane.chkAttendance.Checked
        oRMGrid.Columns(COL_PERFORMANCE).Visible = oRMPane.chkPerformance.Checked
        oRMGrid.Columns(COL_ATTENDANCEPOSSIBLE).Visible = oRMPane.chkAttendancePossible.Checked
        oRMGrid.Columns(COL_PERFORMANCEPOSSIBLE).Visible = oRMPane.chkPerformancePossible.Checked
        oRMGrid.Columns(COL_BENCHMARK).Visible = oRMPane.chkBenchmark.Checked
        oRMGrid.Columns(COL_INDEX).Visible = oRMPane.chkPerformance.Checked
        oRMGrid.Columns(COL_POSSIBLE).Visible = oRMPane.chkPossible.Checked
        oRMGrid.Columns(COL_INDEX).Visible = oRMPane.chkPerformanceIndex.Checked
        g_oSettings.ShowAttendanceColumn = oRMPane.chkAttendance.Checked
        g_oSettings.ShowPerformanceColumn = oRMPane.chkPerformance.Checked
        g_oSettings.ShowAttendancePossibleColumn = oRMPane.chkAttendancePossible.Checked
        g_oSettings.ShowPerformancePossibleColumn = oRMPane.chkPerformancePossible.Checked
        g_oSettings.ShowAttendanceColumnPerSession = oRMPane.chkAttendancePerSession.Checked
        g_oSettings.ShowPerformanceColumnPerSession = oRMPane.chkPerformancePerSession.Checked
        g_oSettings.ShowPossibleColumn = oRMPane.chkPossible.Checked
        g_oSettings.ShowBenchmarkColumns = oRMPane.chkBenchmark.Checked
        g_oSettings.ShowPerformanceIndexColumn = oRMPane.chkPerformanceIndex.Checked
        ' Index 0 is the frozen name column, and the last summary columns fall outside the range.
        ' The summary names inside it start with "col" and match neither prefix, so only session
        ' columns change. An Indeterminate per-session box leaves each column's current visibility
        ' as it is.
        For index As Integer = 1 To oRMGrid.Columns.Count - 5
            ' Tested before the session prefix because an attendance name such as "sa1" also
            ' starts with "s".
            If oRMGrid.Columns(index).Name.StartsWith(ATTENDANCE_COL_PREFIX) Then
                If oRMPane.chkAttendancePerSession.CheckState <> CheckState.Indeterminate Then
                    oRMGrid.Columns(index).Visible = oRMPane.chkAttendancePerSession.Checked
                End If
            ElseIf oRMGrid.Columns(index).Name.StartsWith(SESSION_COL_PREFIX) Then
                If oRMPane.chkPerformancePerSession.CheckState <> CheckState.Indeterminate Then
                    oRMGrid.Columns(index).Visible = oRMPane.chkPerformancePerSession.Checked
                End If
            End If
        Next
        ' If the selection was just hidden, it moves to something visible. A hidden selected
        ' column falls back to the name column. A hidden selected cell switches the grid to
        ' full-row mode and selects that cell's row, which raises SelectionChanged and shows the
        ' participant.
        If oRMGrid.SelectedColumns.Count > 0 Then
            If oRMGrid.SelectedColumns(0).Visible = False Then
                oRMGrid.Columns(0).Selected = True
            End If
        ElseIf oRMGrid.SelectedRows.Count = 0 AndAlso oRMGrid.SelectedCells.Count > 0 AndAlso oRMGrid.SelectedCells(0).Visible = False Then
            Dim index As Integer = oRMGrid.SelectedCells(0).RowIndex
            oRMGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            oRMGrid.Rows(index).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Saves all course data and refreshes its info before the host closes the form; it returns
    ''' True in every case, so a close request is never refused.
    ''' </summary>
    Public Function RequestClose() As Boolean Implements CYVIRO.iTTPhoenixChild.RequestClose
        _Course.SaveAll()
        _Course.UpdateInfo()
        Return True
    End Function

    Public Sub StateChange(ByVal StateChange As CYVIRO.iTTPhoenixChild.eTTStateType) Implements CYVIRO.iTTPhoenixChild.StateChange

    End Sub

    Private Sub EmptyGradeEntrySelected(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant, ByVal oSession As Lorvonia.TTSessionLibrary.TTSessionMetaData)
        ShowCourseHeaders()
    End Sub
    ''' <summary>
    ''' The header labels come from the session tagged on the selected cell's column, which is the
    ''' same session for its score and its attendance column. A session cell with no grade entry
    ''' reaches here with Nothing, because SelectionChanged passes the cell's empty Tag.
    ''' </summary>
    Private Sub GradeEntrySelected(ByVal oGradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry)
        ShowSessionHeaders(CType(oRMGrid.SelectedCells(0).OwningColumn.Tag, Lorvonia.TTSessionLibrary.TTSessionMetaData))
        oRMPane.ShowGradeEntry(oGradeEntry)
    End Sub
    ''' <summary>
    ''' Unassigned-device rows are recognised because their participant belongs to the course's
    ''' Unassigned list, and they get the device view in the pane; all other rows get the
    ''' participant view. The headers revert to course totals in both cases.
    ''' </summary>
    Private Sub ParticipantSelected(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant)
        If oParticipant.Parent Is _Course.Unassigned Then
            oRMPane.ShowUnassignedDevice(oParticipant)
        Else
            oRMPane.ShowParticipant(oParticipant)
        End If
        ShowCourseHeaders()
    End Sub

    ''' <summary>
    ''' Looks the row up by participant ID first and falls back to the device ID, matching the two
    ''' kinds of key AddParticipant stores; a participant with neither key present leaves the grid
    ''' unchanged. The delete-all button is then enabled only while the course's removed list is not
    ''' empty.
    ''' </summary>
    Public Sub RemoveParticipant(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant)
        Dim oRow As DataGridViewRow

        If oRowLookup.ContainsKey(oParticipant.ID) Then
            oRow = oRowLookup(oParticipant.ID)
            oRMGrid.Rows.Remove(oRow)
            oRowLookup.Remove(oParticipant.ID)
        ElseIf oRowLookup.ContainsKey(oParticipant.AssignedDeviceID) Then
            oRow = oRowLookup(oParticipant.AssignedDeviceID)
            oRMGrid.Rows.Remove(oRow)
            oRowLookup.Remove(oParticipant.AssignedDeviceID)
        End If

        If _Course.RemovedList.Count > 0 Then
            btnDeleteAll.Enabled = True
        Else
            btnDeleteAll.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Fills the header labels for one session. The session's AverageScore is multiplied by 100
    ''' before two-decimal formatting, e.g. 0.753 shows as 75.30, while ShowCourseHeaders formats
    ''' the course average as it is. Manual sessions hide the question count and report the master
    ''' list size instead of the responder count.
    ''' </summary>
    Private Sub ShowSessionHeaders(ByVal oSession As Lorvonia.TTSessionLibrary.TTSessionMetaData)
        Dim oMeta As Lorvonia.TTSessionLibrary.TTSessionMetaData = oSession

        lblDateCreated.Text = Common.DisplayString(My.Resources.Localization.DateCreatedX, oMeta.DateCreated.ToShortDateString)
        lblMaxPoints.Text = Common.DisplayString(My.Resources.Localization.MaxiumumPointsX, oMeta.TotalPoints)
        If oMeta.SessionType = Lorvonia.TTSessionLibrary.TTSessionType.Manual Then
            lblMainCount.Visible = False
        Else
            lblMainCount.Visible = True
            lblMainCount.Text = Common.DisplayString(My.Resources.Localization.NumQuestionsX, oMeta.QuestionCount)
        End If

        lblAvgScore.Text = Common.DisplayString(My.Resources.Localization.AverageScoreX, FormatNumber(oMeta.AverageScore * 100, 2))
        If Not (oMeta.IsManual) Then
            lblParticipants.Text = Common.DisplayString(My.Resources.Localization.NumRespondersX, oMeta.ActiveParticipantsCount)
        Else
            lblParticipants.Text = Common.DisplayString(My.Resources.Localization.NumParticipantsX, _Course.MasterList.Count)
        End If
        lblSession.Text = oSession.Name

    End Sub
    ''' <summary>
    ''' Called when a whole session column is selected; it remembers the session for the export menu
    ''' and then fills the headers and the pane.
    ''' </summary>
    Public Sub SessionSelected(ByVal oSession As Lorvonia.TTSessionLibrary.TTSessionMetaData)
        oSelectedSession = oSession
        ShowSessionHeaders(oSession)
        oRMPane.ShowSession(oSession)
    End Sub

    ''' <summary>
    ''' lblMainCount is made visible again at the end because ShowSessionHeaders hides it for manual
    ''' sessions.
    ''' </summary>
    Private Sub ShowCourseHeaders()
        lblDateCreated.Text = Common.DisplayString(My.Resources.Localization.DateCreatedX, _Course.DateCreated.ToShortDateString)
        lblMaxPoints.Text = Common.DisplayString(My.Resources.Localization.MaxiumumPointsX, _Course.TotalPoints)
        lblMainCount.Text = Common.DisplayString(My.Resources.Localization.NumColumnsX, _Course.SessionCount)
        lblAvgScore.Text = Common.DisplayString(My.Resources.Localization.AverageScoreX, FormatNumber(_Course.AverageScore, 2))
        lblParticipants.Text = Common.DisplayString(My.Resources.Localization.NumParticipantsX, _Course.MasterList.Count)
        lblMainCount.Visible = True
    End Sub

    Private Sub CourseSelected()
        ShowCourseHeaders()
        oRMPane.ShowCourse(_Course)
    End Sub

    ''' <summary>
    ''' Adds a named column and returns it. SortMode is Programmatic because the grid refuses
    ''' FullColumnSelect while any column sorts automatically, and this form switches to that mode
    ''' on header clicks. Read-only columns get the totals background and bottom-centred headers.
    ''' oTag carries the session for session columns and is Nothing for summary columns.
    ''' </summary>
    Private Function AddColumn(ByVal ColumnName As String, ByVal ColumnHeader As String, ByVal Align As DataGridViewContentAlignment, Optional ByVal colWidth As Integer = 100, Optional ByVal bReadOnly As Boolean = True, Optional ByVal oTag As Object = Nothing) As DataGridViewColumn
        Dim oColumn As DataGridViewColumn

        oRMGrid.Columns.Add(ColumnName, ColumnHeader)
        oColumn = oRMGrid.Columns(ColumnName)
        oColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        oColumn.ReadOnly = bReadOnly
        If bReadOnly Then
            oColumn.DefaultCellStyle.BackColor = kTotalColor
            oColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
        End If
        oColumn.Width = colWidth
        oColumn.DefaultCellStyle.Alignment = Align
        oColumn.Tag = oTag
        Return oColumn
    End Function

    ''' <summary>
    ''' Rewrites an existing row from the participant's current grade entries and registers its ID
    ''' in oRowLookup if the ID is missing; rows without an ID are not registered here. Totals are
    ''' then recomputed from the grade entries, not from the displayed cells.
    ''' </summary>
    Private Sub UpdateRow(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant, ByVal oRow As DataGridViewRow)
        Dim oGradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry
        Dim index As Integer = 0

        oRow.Tag = oParticipant
        If oParticipant.ID <> "" Then
            If Not oRowLookup.ContainsKey(oParticipant.ID) Then oRowLookup.Add(oParticipant.ID, oRow)

            oRow.Cells(COL_NAME).Value = oParticipant.DisplayName
        Else
            oRow.Cells(COL_NAME).Value = oParticipant.AssignedDeviceID
        End If
        ' index counts sessions from 1 so it matches the column names ShowCourse built in the same
        ' Sessions order.
        For Each session As Lorvonia.TTSessionLibrary.TTSessionMetaData In _Course.Sessions
            index += 1
            If oParticipant.ID <> "" Then
                oGradeEntry = session.GradeEntry(oParticipant.ID)
            Else
                oGradeEntry = session.FindUnassignedGradeEntry(oParticipant.AssignedDeviceID)
            End If
            ' Both cells of the pair carry the same grade entry, which RecordPoints and the cell
            ' painter read back.
            oRow.Cells(SESSION_COL_PREFIX & index).Tag = oGradeEntry
            oRow.Cells(ATTENDANCE_COL_PREFIX & index).Tag = oGradeEntry
            If oGradeEntry Is Nothing Then
                oRow.Cells(SESSION_COL_PREFIX & index).ValueType = NOVALUE.GetType
                oRow.Cells(SESSION_COL_PREFIX & index).Value = NOVALUE
                oRow.Cells(ATTENDANCE_COL_PREFIX & index).ValueType = NOVALUE.GetType
                oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = NOVALUE
            Else
                ' A regular entry's score cell shows the number only when the score was overridden
                ' and otherwise shows NOVALUE. Its attendance cell shows overridden participation
                ' points and otherwise 0.
                If oGradeEntry.AssignedDevice = "" Then 'This is a legit grade entry
                    If oGradeEntry.IsOverriden Then
                        oRow.Cells(SESSION_COL_PREFIX & index).Value = oGradeEntry.Score
                    Else
                        oRow.Cells(SESSION_COL_PREFIX & index).ValueType = NOVALUE.GetType
                        oRow.Cells(SESSION_COL_PREFIX & index).Value = NOVALUE
                    End If
                    If oGradeEntry.IsParticipationOverriden Then
                        oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = oGradeEntry.ParticipationPoints
                    Else
                        oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = 0
                    End If
                ElseIf oGradeEntry.ParticipantID = "" Then 'This is a placeholder grade entry for the participant being added to this session
                    oRow.Cells(SESSION_COL_PREFIX & index).Value = oGradeEntry.Score
                    oRow.Cells(ATTENDANCE_COL_PREFIX & index).ValueType = NOVALUE.GetType
                    oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = NOVALUE
                Else
                    oRow.Cells(SESSION_COL_PREFIX & index).Value = oGradeEntry.Score
                    oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = oGradeEntry.ParticipationPoints
                End If
            End If

        Next
        UpdateParticipantTotals(oRow)
    End Sub

    ''' <summary>
    ''' Creates a row at Position, or appends one when Position is negative or past the end, fills
    ''' it the way UpdateRow does, and returns it. The key added to oRowLookup must not already be
    ''' present, because SortedList.Add throws on a duplicate; ShowCourse checks this for removed
    ''' participants. With IsLive False the row is greyed and read-only and gets no totals, which is
    ''' how unassigned and removed rows are shown.
    ''' </summary>
    Friend Function AddParticipant(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant, ByVal IsLive As Boolean, Optional ByVal Position As Integer = -1) As DataGridViewRow
        Dim oGradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry
        Dim oRow As DataGridViewRow

        Dim total As Double = 0
        Dim attendance As Double = 0
        ' With 10 rows, for example, Position 10 or -1 appends, and Position 3 inserts a new row
        ' before the current fourth row.
        If Position < 0 OrElse Position >= oRMGrid.Rows.Count Then
            oRMGrid.Rows.Add()
            oRow = oRMGrid.Rows(oRMGrid.Rows.Count - 1)
        Else
            oRMGrid.Rows.Insert(Position, 1)
            oRow = oRMGrid.Rows(Position)
        End If
        oRow.Tag = oParticipant
        If oParticipant.ID <> "" Then
            oRowLookup.Add(oParticipant.ID, oRow)
            oRow.Cells(COL_NAME).Value = oParticipant.DisplayName
        Else
            oRowLookup.Add(oParticipant.AssignedDeviceID, oRow)
            oRow.Cells(COL_NAME).Value = oParticipant.AssignedDeviceID
        End If
        Dim index As Integer = 0
        For Each session As Lorvonia.TTSessionLibrary.TTSessionMetaData In _Course.Sessions
            index += 1
            If oParticipant.ID <> "" Then
                oGradeEntry = session.GradeEntry(oParticipant.ID)
                If oGradeEntry Is Nothing Then
                    If oParticipant.Parent Is _Course.MasterList Then 'this is a previously removed participant that is being added back into a live course
                        ' The session's dirty flag is read before the entry is added and restored
                        ' afterwards, so restoring a participant does not by itself make an
                        ' otherwise clean session need saving.
                        Dim bIsDirty As Boolean = False
                        bIsDirty = session.IsDirty
                        oGradeEntry = session.AddGradeEntry(oParticipant)
                        If Not bIsDirty Then session.MakeClean() 'we don't want this action to trigger a save of the session
                    End If
                End If
            Else
                oGradeEntry = session.FindUnassignedGradeEntry(oParticipant.AssignedDeviceID)
            End If
            oRow.Cells(SESSION_COL_PREFIX & index).Tag = oGradeEntry
            oRow.Cells(ATTENDANCE_COL_PREFIX & index).Tag = oGradeEntry
            If oGradeEntry Is Nothing Then
                oRow.Cells(SESSION_COL_PREFIX & index).ValueType = NOVALUE.GetType
                oRow.Cells(SESSION_COL_PREFIX & index).Value = NOVALUE
                oRow.Cells(ATTENDANCE_COL_PREFIX & index).ValueType = NOVALUE.GetType
                oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = NOVALUE
            Else
                If oGradeEntry.AssignedDevice = "" Then 'This is a legit grade entry
                    If oGradeEntry.IsOverriden Then
                        oRow.Cells(SESSION_COL_PREFIX & index).Value = oGradeEntry.Score
                    Else
                        oRow.Cells(SESSION_COL_PREFIX & index).ValueType = NOVALUE.GetType
                        oRow.Cells(SESSION_COL_PREFIX & index).Value = NOVALUE
                    End If
                    ' Unlike UpdateRow, this shows the participation points in the attendance cell
                    ' whether or not they were overridden.
                    oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = oGradeEntry.ParticipationPoints
                ElseIf oGradeEntry.ParticipantID = "" Then 'This is a placeholder grade entry for the participant being added to this session
                    oRow.Cells(SESSION_COL_PREFIX & index).Value = oGradeEntry.Score
                    oRow.Cells(ATTENDANCE_COL_PREFIX & index).ValueType = NOVALUE.GetType
                    oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = NOVALUE
                Else
                    oRow.Cells(SESSION_COL_PREFIX & index).Value = oGradeEntry.Score
                    oRow.Cells(ATTENDANCE_COL_PREFIX & index).Value = oGradeEntry.ParticipationPoints
                End If
                ' Excluded sessions still display their values but add nothing to the totals.
                If Not session.IsExcluded Then
                    total += oGradeEntry.Score
                    attendance += oGradeEntry.ParticipationPoints
                End If
            End If
        Next
        ' Worked example: total 40, attendance 10 and course TotalPoints 80 give Percent
        ' (40+10)/80*100 = 62.5. With Benchmark 60 the benchmark cell reads "+2.50%" in green;
        ' with Benchmark 65 it reads "-2.50%" in salmon. A course with zero total points gets 0
        ' percent instead of a division by zero.
        If IsLive Then
            Dim Percent As Double
            If _Course.TotalPoints > 0 Then
                Percent = ((total + attendance) / _Course.TotalPoints) * 100
            Else
                Percent = 0
            End If

            oRow.Cells(COL_PERFORMANCE).Value = total
            oRow.Cells(COL_ATTENDANCE).Value = attendance
            ' Possible performance is the course total minus the attendance maximum, e.g. 80 - 10
            ' = 70.
            oRow.Cells(COL_PERFORMANCEPOSSIBLE).Value = _Course.TotalPoints - _Course.MaxAttendancePoints
            oRow.Cells(COL_ATTENDANCEPOSSIBLE).Value = _Course.MaxAttendancePoints
            oRow.Cells(COL_TOTAL).Value = total + attendance
            oRow.Cells(COL_POSSIBLE).Value = _Course.TotalPoints
            Dim benchmark As Double = Percent - _Course.Benchmark
            If benchmark >= 0 Then
                oRow.Cells(COL_BENCHMARK).Value = "+" & FormatNumber(benchmark, 2) & "%"
                oRow.Cells(COL_BENCHMARK).Style.BackColor = kPositiveColor
            Else
                oRow.Cells(COL_BENCHMARK).Value = FormatNumber(benchmark, 2) & "%"
                oRow.Cells(COL_BENCHMARK).Style.BackColor = kNegativeColor
            End If
            oRow.Cells(COL_INDEX).Value = _Course.GetPerformance(Percent)
            oRow.Cells(COL_PERCENT).Value = FormatNumber(Percent, 2) & "%"

        Else
            oRow.DefaultCellStyle.BackColor = Color.LightGray
            oRow.ReadOnly = True
        End If
        ' Keeps the Unassigned header's visibility in step with the course; it does nothing before
        ' ShowCourse has created that row.
        UpdateUnassignedState()
        Return oRow
    End Function

    Friend Sub UpdateUnassignedState()
        If oUnassigned IsNot Nothing Then
            If _Course.Unassigned.Count > 0 Then
                oUnassigned.Visible = True
            Else
                oUnassigned.Visible = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes one row's summary cells from its participant's grade entries in every
    ''' non-excluded session, using the same arithmetic as AddParticipant. oRow must carry a
    ''' participant in Tag, and a Nothing row is ignored.
    ''' </summary>
    Public Sub UpdateParticipantTotals(ByVal oRow As DataGridViewRow)
        ' Writing the total cells raises CellValueChanged, which comes back here; Mono raises it even
        ' for an unchanged value, so the nested call is skipped.
        Static bWriting As Boolean = False
        If oRow Is Nothing OrElse bWriting Then Return
        bWriting = True
        Dim oGradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry
        Dim oParticipant As Lorvonia.TTSessionLibrary.TTParticipant
        Dim total As Double = 0
        Dim attendance As Double = 0
        oParticipant = CType(oRow.Tag, Lorvonia.TTSessionLibrary.TTParticipant)

        For Each session As Lorvonia.TTSessionLibrary.TTSessionMetaData In _Course.Sessions
            ' Participants without an ID are unassigned devices and find their entries by device
            ' ID.
            If oParticipant.ID <> "" Then
                oGradeEntry = session.GradeEntry(oParticipant.ID)
            Else
                oGradeEntry = session.FindUnassignedGradeEntry(oParticipant.AssignedDeviceID)
            End If
            ' Sessions where the participant has no entry contribute nothing.
            If oGradeEntry Is Nothing = False Then
                If Not session.IsExcluded Then
                    total += oGradeEntry.Score
                    attendance += oGradeEntry.ParticipationPoints
                End If
            End If
        Next
        Dim Percent As Double

        If _Course.TotalPoints > 0 Then
            Percent = ((total + attendance) / _Course.TotalPoints) * 100
        Else
            Percent = 0
        End If

        oRow.Cells(COL_PERFORMANCE).Value = total
        oRow.Cells(COL_ATTENDANCE).Value = attendance
        oRow.Cells(COL_PERFORMANCEPOSSIBLE).Value = _Course.TotalPoints - _Course.MaxAttendancePoints
        oRow.Cells(COL_ATTENDANCEPOSSIBLE).Value = _Course.MaxAttendancePoints
        oRow.Cells(COL_TOTAL).Value = total + attendance
        oRow.Cells(COL_POSSIBLE).Value = _Course.TotalPoints
        Dim benchmark As Double = Percent - _Course.Benchmark
        If benchmark >= 0 Then
            oRow.Cells(COL_BENCHMARK).Value = "+" & FormatNumber(benchmark, 2) & "%"
            oRow.Cells(COL_BENCHMARK).Style.BackColor = kPositiveColor
        Else
            oRow.Cells(COL_BENCHMARK).Value = FormatNumber(benchmark, 2) & "%"
            oRow.Cells(COL_BENCHMARK).Style.BackColor = kNegativeColor
        End If
        ' The index column shows whatever GetPerformance returns for this percent.
        ' BenchmarkChanged and the index sort read the Percent cell's text rather than this value.
        oRow.Cells(COL_INDEX).Value = _Course.GetPerformance(Percent)
        oRow.Cells(COL_PERCENT).Value = FormatNumber(Percent, 2) & "%"
        bWriting = False
    End Sub

    ''' <summary>
    ''' Looks the row up by participant ID only, so this overload fits participants that have an ID;
    ''' device-keyed rows are reached through the row overload.
    ''' </summary>
    Public Sub UpdateParticipantTotals(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant)
        UpdateParticipantTotals(oRowLookup(oParticipant.ID))
    End Sub

    ''' <summary>
    ''' Chooses the lookup key the same way AddParticipant stored it: the device ID when the
    ''' participant has no ID.
    ''' </summary>
    Public Sub UpdateParticipant(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant)
        If oParticipant.ID = "" Then
            UpdateRow(oParticipant, oRowLookup(oParticipant.AssignedDeviceID))
        Else
            UpdateRow(oParticipant, oRowLookup(oParticipant.ID))
        End If
    End Sub

    ''' <summary>
    ''' Only the name cell changes; the row is found by participant ID.
    ''' </summary>
    Public Sub UpdateName(ByVal oParticipant As Lorvonia.TTSessionLibrary.TTParticipant)
        Dim oRow As DataGridViewRow

        oRow = oRowLookup(oParticipant.ID)
        oRow.Cells(COL_NAME).Value = oParticipant.DisplayName
    End Sub

    ''' <summary>
    ''' Rebuilds the whole grid for oCourse. Columns must exist before rows are filled, each section
    ''' header row is added before its members, and UpdateColumnsShown runs last so the new columns
    ''' get the stored visibility. It is also called after a manual session is added, after a
    ''' reorder, after delete-all, after the integration dialog and from the overview button.
    ''' </summary>
    Public Sub ShowCourse(ByVal oCourse As Turning.Repository.TTCourse)
        Dim index As Integer = 0
        Dim oColumn As DataGridViewColumn

        Dim oParticipant As Lorvonia.TTSessionLibrary.TTParticipant
        Dim oRow As DataGridViewRow

        chkRemoved.Checked = g_oSettings.ShowRemovedList
        _Course = oCourse
        oRMGrid.Columns.Clear()
        oRMGrid.Rows.Clear()
        oColumnLookup.Clear()
        oColumnLookup_Att.Clear()
        oRowLookup.Clear()
        oRMGrid.SelectionMode = DataGridViewSelectionMode.CellSelect     ' Force selection mode to cellselect when resetting the grid


        oRMGrid.SuspendLayout()
        oRMGrid.DefaultCellStyle.SelectionBackColor = kHightLightColor
        oRMGrid.DefaultCellStyle.SelectionForeColor = Color.FromArgb(40, 40, 40)

        oRMGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

        oRMGrid.Columns.Add(COL_NAME, My.Resources.Localization.Name)
        oRMGrid.Columns(COL_NAME).HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomLeft
        oRMGrid.Columns(COL_NAME).DefaultCellStyle.BackColor = kNameColor
        oRMGrid.Columns(COL_NAME).ReadOnly = True
        oRMGrid.Columns(COL_NAME).SortMode = DataGridViewColumnSortMode.Programmatic
        oRMGrid.Columns(COL_NAME).Frozen = True
        oRMGrid.Columns(COL_NAME).Width = 200

        'refresh the grades
        oCourse.Refresh(False)

        Dim sessionname As String
        ' Each session gets two adjacent columns, score then attendance, both tagged with the
        ' session and registered under its RepositoryGUID; excluded sessions start grey. Two
        ' sessions with the same RepositoryGUID would make SortedList.Add throw.
        For Each oSession As Lorvonia.TTSessionLibrary.TTSessionMetaData In oCourse.Sessions
            index += 1
            oSession = oCourse.Session(index - 1)
            sessionname = oSession.Name
            oColumn = AddColumn(SESSION_COL_PREFIX & index, sessionname, DataGridViewContentAlignment.MiddleRight, 100, False, oSession)
            oColumnLookup.Add(oSession.RepositoryGUID, oColumn)
            If oSession.IsExcluded Then oColumn.DefaultCellStyle.BackColor = kExcludedColor

            oColumn = AddColumn(ATTENDANCE_COL_PREFIX & index, "ATT: " & sessionname, DataGridViewContentAlignment.MiddleRight, 100, False, oSession)
            oColumnLookup_Att.Add(oSession.RepositoryGUID, oColumn)
            If oSession.IsExcluded Then oColumn.DefaultCellStyle.BackColor = kExcludedColor
        Next

        ' Nine read-only summary columns follow the session pairs; UpdateColumnsShown and the
        ' painter find them by name, not by position.
        AddColumn(COL_PERFORMANCE, My.Resources.Localization.RM_TotalPerformance, DataGridViewContentAlignment.MiddleRight, 125)
        AddColumn(COL_PERFORMANCEPOSSIBLE, My.Resources.Localization.RM_PossiblePerformance, DataGridViewContentAlignment.MiddleRight, 138)
        AddColumn(COL_ATTENDANCE, My.Resources.Localization.RM_TotalAttendance, DataGridViewContentAlignment.MiddleRight, 120)
        AddColumn(COL_ATTENDANCEPOSSIBLE, My.Resources.Localization.RM_PossibleAttendance, DataGridViewContentAlignment.MiddleRight, 140)
        AddColumn(COL_TOTAL, My.Resources.Localization.RM_TotalPoints, DataGridViewContentAlignment.MiddleRight)
        AddColumn(COL_POSSIBLE, My.Resources.Localization.RM_TotalPointsPossible, DataGridViewContentAlignment.MiddleRight, 140)
        oColumn = AddColumn(COL_PERCENT, My.Resources.Localization.RM_Percent, DataGridViewContentAlignment.MiddleRight)
        oColumn = AddColumn(COL_BENCHMARK, My.Resources.Localization.RM_BenchmarkPerformance, DataGridViewContentAlignment.MiddleRight, 156)
        AddColumn(COL_INDEX, My.Resources.Localization.RM_PerformanceScale, DataGridViewContentAlignment.MiddleCenter, 130)

        ' Master-list participants come first, as live rows with totals.
        For Each oParticipant In oCourse.MasterList.Participants
            AddParticipant(oParticipant, True)
        Next

        ' The unassigned header row has no Tag, which is how GetRowType, BenchmarkChanged,
        ' UpdateSession and the selection handlers treat it as a non-participant row.
        oRMGrid.Rows.Add()
        oUnassigned = oRMGrid.Rows(oRMGrid.Rows.Count - 1)
        oUnassigned.ReadOnly = True
        oUnassigned.Cells(COL_NAME).Value = My.Resources.Localization.UnassignedDevices
        oUnassigned.DefaultCellStyle.BackColor = kSectionColor
        oUnassigned.DefaultCellStyle.ForeColor = Color.White
        oUnassigned.DefaultCellStyle.SelectionBackColor = kSectionHighlightColor
        oUnassigned.DefaultCellStyle.SelectionForeColor = Color.White
        oUnassigned.DefaultCellStyle.Font = New Font(oRMGrid.DefaultCellStyle.Font.FontFamily, oRMGrid.DefaultCellStyle.Font.Size, FontStyle.Bold)
        oUnassigned.ReadOnly = True
        If oCourse.Unassigned.Count > 0 Then
            oUnassigned.Visible = True
            For Each oParticipant In oCourse.Unassigned.Participants
                AddParticipant(oParticipant, False)
            Next
        Else
            oUnassigned.Visible = False
        End If

        ' The removed-participants header and its rows follow the stored setting. A removed
        ' participant whose ID is already in oRowLookup is skipped, so the lookup add cannot
        ' throw.
        oRMGrid.Rows.Add()
        oRow = oRMGrid.Rows(oRMGrid.Rows.Count - 1)
        oRow.Cells(COL_NAME).Value = My.Resources.Localization.RemovedParticipants
        oRow.DefaultCellStyle.BackColor = kSectionColor
        oRow.DefaultCellStyle.ForeColor = Color.White
        oRow.DefaultCellStyle.SelectionBackColor = kSectionHighlightColor
        oRow.DefaultCellStyle.SelectionForeColor = Color.White
        oRow.DefaultCellStyle.Font = New Font(oRMGrid.DefaultCellStyle.Font.FontFamily, oRMGrid.DefaultCellStyle.Font.Size, FontStyle.Bold)
        oRow.ReadOnly = True
        oRow.Visible = g_oSettings.ShowRemovedList
        For Each oParticipant In oCourse.RemovedList.Participants
            If Not oRowLookup.ContainsKey(oParticipant.ID) Then
                oRow = AddParticipant(oParticipant, False)
                oRow.Visible = g_oSettings.ShowRemovedList
            End If
        Next

        ' Sorting by name goes through oRMGrid_SortCompare, which keeps the groups together in
        ' GetRowType order: master participants, unassigned header, unassigned devices, removed
        ' header, removed participants.
        oRMGrid.Sort(oRMGrid.Columns(COL_NAME), System.ComponentModel.ListSortDirection.Ascending)
        lblCourse.Text = _Course.Name

        ' _Course was just assigned from oCourse, so this check depends only on the removed list.
        If _Course IsNot Nothing AndAlso _Course.RemovedList.Count > 0 Then
            btnDeleteAll.Enabled = True
        Else
            btnDeleteAll.Enabled = False
        End If

        btnDeleteAll.Visible = chkRemoved.Checked

        UpdateColumnsShown()

        CourseSelected()
        oRMGrid.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Recomputes the benchmark and index cells after the course benchmark changes, without
    ''' touching the totals. Percent is read back from the percent cell's text, e.g. "62.50%"
    ''' becomes 62.5, and a cell that cannot be read counts as 0. Section rows have no Tag and are
    ''' skipped.
    ''' </summary>
    Friend Sub BenchmarkChanged()
        Dim benchmark As Double
        Dim Percent As Double = 0
        For Each oRow As DataGridViewRow In oRMGrid.Rows
            If oRow.Tag Is Nothing = False Then
                Try
                    Percent = CType(oRow.Cells(COL_PERCENT).Value.ToString.Replace("%", ""), Double)
                Catch
                    Percent = 0
                End Try
                benchmark = Percent - _Course.Benchmark
                If benchmark >= 0 Then
                    oRow.Cells(COL_BENCHMARK).Value = "+" & FormatNumber(benchmark, 2) & "%"
                    oRow.Cells(COL_BENCHMARK).Style.BackColor = kPositiveColor
                Else
                    oRow.Cells(COL_BENCHMARK).Value = FormatNumber(benchmark, 2) & "%"
                    oRow.Cells(COL_BENCHMARK).Style.BackColor = kNegativeColor
                End If
                oRow.Cells(COL_INDEX).Value = _Course.GetPerformance(Percent)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Saves before raising CloseMe, so the host closes the form only after the data is written.
    ''' </summary>
    Public Sub CloseResultsManager()
        Save()
        RaiseEvent CloseMe()
    End Sub
    ''' <summary>
    ''' Wraps SaveAll in a progress display; StopProgress is given the ID that StartProgress
    ''' returned.
    ''' </summary>
    Private Sub Save()
        Dim processID As Integer = 0
        Dim prog As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm
        processID = prog.StartProgress(My.Resources.Localization.SavingResults, True, False)

        _Course.SaveAll()
        prog.StopProgress(processID)
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        CloseResultsManager()
    End Sub

    ''' <summary>
    ''' Used by SortCompare to keep the row groups in a fixed order. Section headers have no
    ''' participant Tag, so they are told apart by their localised name text.
    ''' </summary>
    Private Function GetRowType(ByVal oRow As DataGridViewRow) As Integer
        'Need to tell the types of rows apart.
        '0 - Header, Unassigned, Removed
        '1 - Participant in Master List
        '2 - Unassigned Device Section header
        '3 - Unassigned Device
        '4 - Removed Section header
        '5 - Removed Participant

        If oRow.Tag Is Nothing Then
            If oRow.Cells(COL_NAME).Value = My.Resources.Localization.RemovedParticipants Then
                Return 4
            ElseIf oRow.Cells(COL_NAME).Value = My.Resources.Localization.UnassignedDevices Then
                Return 2
            Else
                Return 0
            End If
        Else
            ' Participant rows are classed by which of the course's lists owns them; a list other
            ' than the master or removed list is treated as unassigned.
            If oRow.Tag.Parent Is _Course.MasterList Then
                Return 1
            ElseIf oRow.Tag.Parent Is _Course.RemovedList Then
                Return 5
            Else
                Return 3
            End If
        End If

    End Function

    ''' <summary>
    ''' Both the end of an edit and any value change route the cell to RecordPoints. Values that
    ''' RecordPoints writes back raise CellValueChanged and re-enter it, and UpdateParticipantTotals
    ''' guards against its own writes.
    ''' </summary>
    Private Sub oRMGrid_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles oRMGrid.CellEndEdit
        RecordPoints(oRMGrid.Item(e.ColumnIndex, e.RowIndex))
    End Sub

    Private Sub oRMGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles oRMGrid.CellValueChanged
        ' Header cells, with row index -1, are ignored.
        If e.RowIndex < 0 Then Return
        RecordPoints(oRMGrid.Item(e.ColumnIndex, e.RowIndex))
    End Sub

    ''' <summary>
    ''' Custom comparer for every sort. Rows are first ordered by their GetRowType group so sections
    ''' never mix, then within a group by the sorted column. e.Handled is set so the grid uses this
    ''' result instead of its own comparison.
    ''' </summary>
    Private Sub oRMGrid_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles oRMGrid.SortCompare
        Dim rowA As DataGridViewRow
        Dim rowB As DataGridViewRow
        Dim ordA, ordB As Integer
        Dim Percent1, Percent2 As Double

        If e.RowIndex1 = e.RowIndex2 Then
            e.SortResult = 0
            Exit Sub
        Else


            Try
                rowA = oRMGrid.Rows(e.RowIndex1)
                rowB = oRMGrid.Rows(e.RowIndex2)
            Catch
                e.SortResult = 0
                e.Handled = True
                Exit Sub
            End Try
            'Otherwise compare
            ordA = GetRowType(rowA)
            ordB = GetRowType(rowB)
            ' For example, a master participant (group 1) sorts before an unassigned device (group
            ' 3), and two unassigned devices (both group 3) are compared by device ID.
            If ordA > ordB Then
                e.SortResult = 1
            ElseIf ordA < ordB Then
                e.SortResult = -1
            ElseIf ordA = 3 Then
                e.SortResult = StrComp(rowA.Tag.assigneddeviceid, rowB.Tag.assigneddeviceid)
            Else
                e.SortResult = 0
            End If
            ' Only the group result is negated for a descending sort; the column comparison below
            ' runs afterwards and is not negated here.
            If oRMGrid.SortOrder = SortOrder.Descending Then
                e.SortResult = e.SortResult * -1
            End If

            If e.SortResult = 0 Then
                Try
                    ' Name column: plain string comparison. Index column: the Percent cells are
                    ' compared, higher percent first, with ties broken by name. Other columns:
                    ' NOVALUE sorts after any number, numbers sort higher first, and ties go by
                    ' name, so values 8, "-", 12 order as 12, 8, "-". Any conversion failure
                    ' counts as equal.
                    If e.Column.Name = COL_NAME Then
                        e.SortResult = StrComp(e.CellValue1, e.CellValue2)
                    ElseIf e.Column.Name = COL_INDEX Then
                        Percent1 = CDbl(Replace(rowA.Cells(COL_PERCENT).Value, "%", ""))
                        Percent2 = CDbl(Replace(rowB.Cells(COL_PERCENT).Value, "%", ""))
                        If Percent1 > Percent2 Then
                            e.SortResult = -1
                        ElseIf Percent1 < Percent2 Then
                            e.SortResult = 1
                        Else
                            e.SortResult = StrComp(rowA.Cells(COL_NAME).Value, rowB.Cells(COL_NAME).Value)
                        End If
                    Else
                        If CStr(e.CellValue1) = NOVALUE Then
                            If CStr(e.CellValue2) = NOVALUE Then
                                e.SortResult = StrComp(rowA.Cells(COL_NAME).Value, rowB.Cells(COL_NAME).Value)
                            Else
                                e.SortResult = 1
                            End If
                        ElseIf CStr(e.CellValue2) = NOVALUE Then
                            e.SortResult = -1

                        Else
                            ' Benchmark text such as "+2.50%" is compared as 2.5 once the percent
                            ' sign is removed.
                            Percent1 = CDbl(Replace(e.CellValue1, "%", ""))
                            Percent2 = CDbl(Replace(e.CellValue2, "%", ""))
                            If Percent1 > Percent2 Then
                                e.SortResult = -1
                            ElseIf Percent1 < Percent2 Then
                                e.SortResult = 1
                            Else
                                e.SortResult = StrComp(rowA.Cells(COL_NAME).Value, rowB.Cells(COL_NAME).Value)
                            End If
                        End If
                    End If
                Catch
                    e.SortResult = 0
                End Try
            End If
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Custom painting. In the name column, a cell with error text is painted normally and
    ''' m_ErrOverlay is drawn 6 px in from its right edge and 5 px down. Other cells are painted
    ''' normally, then get a 2 px black line on the left edge for score and summary cells and on the
    ''' right edge for attendance cells, which frames each session's score/attendance pair.
    ''' </summary>
    Private Sub gradesTable_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles oRMGrid.CellPainting
        Dim Overriden As Boolean = False
        If e.ColumnIndex = 0 And e.RowIndex > -1 Then
            If Not e.ErrorText Is Nothing And e.ErrorText <> "" Then
                e.Paint(e.CellBounds, e.PaintParts)
                Dim bounds As Rectangle = e.CellBounds
                bounds.X += bounds.Width - m_ErrOverlay.Width - 6
                bounds.Y += 5
                bounds.Width = m_ErrOverlay.Width
                bounds.Height = m_ErrOverlay.Height
                e.Graphics.DrawImage(m_ErrOverlay, bounds)
                e.Handled = True
            End If
        ElseIf e.ColumnIndex > 0 AndAlso e.RowIndex > -1 Then
            If oRMGrid.Columns(e.ColumnIndex).Name.StartsWith(ATTENDANCE_COL_PREFIX) = False Then
                e.Paint(e.ClipBounds, e.PaintParts)
                Dim p As Pen = New Pen(Color.Black)
                p.Width = 2
                e.Graphics.DrawLine(p, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.X, e.CellBounds.Y + e.CellBounds.Height)
                p.Dispose()
            Else
                e.Paint(e.ClipBounds, e.PaintParts)
                Dim p As Pen = New Pen(Color.Black)
                p.Width = 2
                e.Graphics.DrawLine(p, e.CellBounds.X + e.CellBounds.Width, e.CellBounds.Y, e.CellBounds.X + e.CellBounds.Width, e.CellBounds.Y + e.CellBounds.Height)
                p.Dispose()
            End If
            ' A cell of a non-manual session gets a 10 px corner triangle when its grade entry
            ' holds an overridden score, or overridden participation points for an attendance
            ' cell. Summary cells carry no grade entry, so ge is Nothing and their column's empty
            ' Tag is never read.
            Dim oParticipant As Lorvonia.TTSessionLibrary.TTParticipant = CType(oRMGrid.Rows(e.RowIndex).Tag, Lorvonia.TTSessionLibrary.TTParticipant)
            Dim oSession As Lorvonia.TTSessionLibrary.TTSessionMetaData = CType(oRMGrid.Columns(e.ColumnIndex).Tag, Lorvonia.TTSessionLibrary.TTSessionMetaData)
            Dim oCell As DataGridViewCell = oRMGrid.Item(e.ColumnIndex, e.RowIndex)
            If oParticipant IsNot Nothing Then
                Dim ge As Lorvonia.TTSessionLibrary.TTGradeEntry = CType(oCell.Tag, Lorvonia.TTSessionLibrary.TTGradeEntry)
                If oCell.OwningColumn.Name.StartsWith(ATTENDANCE_COL_PREFIX) Then
                    If ge IsNot Nothing AndAlso (ge.IsParticipationOverriden And Not (oSession.SessionType = Lorvonia.TTSessionLibrary.TTSessionType.Manual)) Then
                        Overriden = True
                    End If
                ElseIf ge IsNot Nothing AndAlso (ge.IsOverriden And Not (oSession.SessionType = Lorvonia.TTSessionLibrary.TTSessionType.Manual)) Then
                    Overriden = True
                End If
                If Overriden Then
                    Dim x As Integer = e.CellBounds.X
                    Dim y As Integer = e.CellBounds.Y

                    ' The points (x+10,y), (x,y+10) and (x,y) form a right triangle with 10 px
                    ' legs along the cell's top and left edges.
                    Dim vertices() As Point = New Point() {New Point(x + 10, y), New Point(x, y + 10), New Point(x, y)}

                    If oCell IsNot Nothing AndAlso oCell.ColumnIndex = e.ColumnIndex AndAlso oCell.RowIndex = e.RowIndex Then
                        e.Graphics.FillPolygon(Brushes.Black, vertices)
                    Else
                        e.Graphics.FillPolygon(Brushes.DarkGray, vertices)
                    End If
                    e.Handled = True
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Captures the text editor each time editing starts; WithEvents moves the KeyPress and
    ''' LostFocus handlers to the new control. TryCast leaves the field Nothing for editors that are
    ''' not TextBoxes.
    ''' </summary>
    Private Sub oRMGrid_EditingControlShowing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles oRMGrid.EditingControlShowing
        oCellEditor = TryCast(e.Control, TextBox)
    End Sub

    ''' <summary>
    ''' Keys that NumbersOnly rejects are marked handled and never reach the editor; the range
    ''' passed is -1,000,000 to 1,000,000.
    ''' </summary>
    Private Sub oCellEditor_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles oCellEditor.KeyPress
        e.Handled = CYVIRO.TTNumericBox.NumbersOnly(oCellEditor, e.KeyChar, -1000000.0, 1000000.0, True)
        If Not e.Handled Then MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' Normalises the editor text when focus leaves. A parseable number is written back in its
    ''' default form, e.g. "007.50" becomes "7.5", and anything else becomes empty, which
    ''' RecordPoints treats as clearing an override.
    ''' </summary>
    Private Sub oCellEditor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles oCellEditor.LostFocus
        Dim x As Double
        If Double.TryParse(oCellEditor.Text, x) Then
            oCellEditor.Text = x
        Else
            oCellEditor.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Applies an edited cell to its grade entry and recomputes the row. A cell without a grade
    ''' entry only triggers a totals update on participant rows. Attendance cells set or clear a
    ''' participation-points override, and score cells set or clear a point override. Each path
    ''' writes the entry's resulting value back to the cell, so the grid shows what was stored.
    ''' </summary>
    Private Sub RecordPoints(ByVal oCell As DataGridViewCell)
        If oCell.Tag Is Nothing Then
            If oCell.OwningRow.Tag IsNot Nothing Then
                UpdateParticipantTotals(oCell.OwningRow)
            End If
        Else
            If oCell.OwningColumn.Name.StartsWith(ATTENDANCE_COL_PREFIX) Then
                Dim ge As Lorvonia.TTSessionLibrary.TTGradeEntry = CType(oCell.Tag, Lorvonia.TTSessionLibrary.TTGradeEntry)
                Try
                    ' An empty attendance cell clears the override and shows the computed
                    ' participation points. This block and the next one need the cell's ValueType
                    ' to still be Object or Double; a cell whose ValueType was set to String when
                    ' it got NOVALUE skips both.
                    If oCell.ValueType.Name = "Object" AndAlso CStr(oCell.Value) = "" Then
                            ge.UnsetOverrideParticipationPoints()
                            oCell.Value = ge.ParticipationPoints
                    End If
                    ' Example: participation points are 2 and the user types 3, so 3 differs, an
                    ' override of 3 is stored, and the cell shows the entry's resulting points. If
                    ' CDbl fails, for example on NOVALUE, the exception is swallowed and the code
                    ' falls through to the reset below.
                    If oCell.ValueType Is 0.0.GetType OrElse oCell.ValueType.Name = "Object" Then
                        Dim value As Double = CDbl(oCell.Value)
                        If value <> ge.ParticipationPoints Then
                            ge.OverrideParticipationPoints(value)
                            oCell.Value = ge.ParticipationPoints
                        End If
                        UpdateParticipantTotals(oCell.OwningRow)
                        Exit Sub
                    End If
                Catch ex As Exception

                End Try

                If ge.ParticipantID = "" Then ' this is a placeholder grade entry for this student, don't let them assign attendance to the dummy entry 
                    If oCell.Value <> NOVALUE Then
                        oCell.Value = NOVALUE
                    End If
                Else
                    ' A regular entry whose typed value was not applied just gets its stored
                    ' participation points back.
                    oCell.Value = ge.ParticipationPoints
                End If
                UpdateParticipantTotals(oCell.OwningRow)
            Else
                Dim ge As Lorvonia.TTSessionLibrary.TTGradeEntry = CType(oCell.Tag, Lorvonia.TTSessionLibrary.TTGradeEntry)
                ' For score cells, both NOVALUE and an empty cell clear the point override; a
                ' regular entry then shows NOVALUE again, and a device-backed entry shows its
                ' score.
                If CStr(oCell.Value) = NOVALUE Then
                    ge.UnsetPointOverride()
                    If ge.AssignedDevice = "" Then
                        oCell.Value = NOVALUE
                    Else
                        oCell.Value = ge.Score
                    End If
                ElseIf CStr(oCell.Value) = "" Then
                    ge.UnsetPointOverride()
                    If ge.AssignedDevice = "" Then
                        oCell.Value = NOVALUE
                    Else
                        oCell.Value = ge.Score
                    End If
                Else
                    Try
                        'if points are different from original score, mark as an override.
                        If oCell.Value <> ge.Score OrElse (oCell.Value = 0 AndAlso String.IsNullOrEmpty(ge.AssignedDevice)) Then
                            ge.SetPointOverride(CDbl(oCell.Value))
                            oCell.Value = ge.Score
                        End If
                    Catch ex As Exception
                        ' A value that cannot be compared or converted restores the stored display
                        ' and leaves the entry unchanged.
                        If ge.AssignedDevice = "" Then
                            oCell.Value = NOVALUE
                        Else
                            oCell.Value = ge.Score
                        End If
                    End Try
                End If

                UpdateParticipantTotals(oCell.OwningRow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes the new selection to the matching display. Whole columns show their session, or the
    ''' course for the name and summary columns. Whole rows show their participant, or the course
    ''' for section headers. Single cells show their grade entry. The first displayed row and column
    ''' are saved first and restored afterwards, so the view does not jump.
    ''' </summary>
    Private Sub oRMGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oRMGrid.SelectionChanged
        Dim oRow As DataGridViewRow
        Static horiz_scroll As Integer
        Static vert_scroll As Integer
        horiz_scroll = oRMGrid.FirstDisplayedScrollingRowIndex
        vert_scroll = oRMGrid.FirstDisplayedScrollingColumnIndex
        oSelectedSession = Nothing
        Select Case oRMGrid.SelectionMode
            Case DataGridViewSelectionMode.FullColumnSelect
                If oRMGrid.SelectedColumns.Count < 1 Then
                    CourseSelected()
                ElseIf oRMGrid.SelectedColumns(0).Tag Is Nothing Then
                    CourseSelected()
                Else
                    SessionSelected(CType(oRMGrid.SelectedColumns(0).Tag, Lorvonia.TTSessionLibrary.TTSessionMetaData))
                End If
            Case DataGridViewSelectionMode.FullRowSelect
                If oRMGrid.SelectedRows.Count < 1 Then
                    CourseSelected()
                ElseIf oRMGrid.SelectedRows(0).Tag Is Nothing Then
                    CourseSelected()
                Else
                    ParticipantSelected(CType(oRMGrid.SelectedRows(0).Tag, Lorvonia.TTSessionLibrary.TTParticipant))
                End If
            Case DataGridViewSelectionMode.CellSelect
                If oRMGrid.SelectedCells.Count < 1 Then
                    CourseSelected()    'nothing was selected, show the course-level info
                Else
                    ' Name and summary cells carry neither a grade entry nor a session, so the
                    ' grid switches to row mode and selects the row; that raises SelectionChanged
                    ' again, which then takes the FullRowSelect branch.
                    If oRMGrid.SelectedCells(0).Tag Is Nothing AndAlso oRMGrid.SelectedCells(0).OwningColumn.Tag Is Nothing Then
                        'row selection does not update in cellselect mode.  This hack forces a row update
                        oRow = oRMGrid.SelectedCells(0).OwningRow
                        oRMGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        oRow.Selected = True
                    Else
                        GradeEntrySelected(CType(oRMGrid.SelectedCells(0).Tag, Lorvonia.TTSessionLibrary.TTGradeEntry))
                    End If
                End If
        End Select
        ' The saved indexes are restored only while they are still within the grid's row and
        ' column counts, because the grid rejects an out-of-range first displayed index.
        If horiz_scroll < oRMGrid.RowCount AndAlso horiz_scroll >= 0 Then
            'keep scroll
            oRMGrid.FirstDisplayedScrollingRowIndex = horiz_scroll
        End If
        If vert_scroll < oRMGrid.ColumnCount AndAlso vert_scroll >= 0 Then
            'keep scroll
            oRMGrid.FirstDisplayedScrollingColumnIndex = vert_scroll
        End If

    End Sub

    ''' <summary>
    ''' Header clicks drive sorting and switch to whole-column selection, and clicks inside rows
    ''' switch back to cell selection. The first click on a header only remembers that header; the
    ''' next click sorts ascending and later clicks alternate, so clicking the total header three
    ''' times gives no sort, then ascending, then descending. Clicking a different header starts
    ''' again at the no-sort step.
    ''' </summary>
    Private Sub oRMGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles oRMGrid.CellMouseDown
        Static oLastSortColumn As DataGridViewColumn
        Static bAsc As Boolean = False
        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                If e.RowIndex = -1 Then 'column heading
                    If oLastSortColumn Is oRMGrid.Columns(e.ColumnIndex) Then
                        If Not bAsc Then
                            oRMGrid.Sort(oLastSortColumn, System.ComponentModel.ListSortDirection.Ascending)
                            bAsc = True
                        Else
                            oRMGrid.Sort(oLastSortColumn, System.ComponentModel.ListSortDirection.Descending)
                            bAsc = False
                        End If
                    Else
                        oLastSortColumn = oRMGrid.Columns(e.ColumnIndex)
                        bAsc = False
                    End If
                    ' e.ColumnIndex is -1 for the top-left corner header, which leaves the mode
                    ' unchanged.
                    If e.ColumnIndex >= 0 Then oRMGrid.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                Else    'row
                    oRMGrid.SelectionMode = DataGridViewSelectionMode.CellSelect
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Stores the choice, then shows or hides the removed-section header and each removed
    ''' participant's row to match the box. If this hides the current selection, btnOverview_Click
    ''' rebuilds the grid from the course.
    ''' </summary>
    Private Sub chkRemoved_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRemoved.CheckedChanged
        Dim oRow As DataGridViewRow
        g_oSettings.ShowRemovedList = chkRemoved.Checked

        For Each oRow In oRMGrid.Rows
            If oRow.Tag Is Nothing Then
                If oRow.Cells(COL_NAME).Value = My.Resources.Localization.RemovedParticipants Then oRow.Visible = g_oSettings.ShowRemovedList
            Else
                If oRow.Tag.parent Is _Course.RemovedList Then oRow.Visible = g_oSettings.ShowRemovedList
            End If
        Next

        oRMGrid.Update()
        If oRMGrid.SelectionMode = DataGridViewSelectionMode.CellSelect Then
            If oRMGrid.SelectedCells.Count > 0 AndAlso Not oRMGrid.SelectedCells(0).Visible Then btnOverview_Click(Nothing, Nothing)
        ElseIf oRMGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect Then
            If oRMGrid.SelectedRows.Count > 0 AndAlso Not oRMGrid.SelectedRows(0).Visible Then btnOverview_Click(Nothing, Nothing)
        End If

        btnDeleteAll.Visible = chkRemoved.Checked


    End Sub

    ''' <summary>
    ''' Refreshes one session's column pair after its data changed. It recolours both columns by
    ''' exclusion and copies changed scores and participation points from each row's grade entry.
    ''' Totals are recomputed only for rows that changed, or for each participant row when
    ''' bForceTotalUpdate is set. The session must already have columns, or the lookups throw.
    ''' </summary>
    Public Sub UpdateSession(ByVal oMeta As Lorvonia.TTSessionLibrary.TTSessionMetaData, Optional ByVal bForceTotalUpdate As Boolean = False)
        Dim bUpdateTotals As Boolean
        Dim oColumn As DataGridViewColumn = oColumnLookup(oMeta.RepositoryGUID)
        Dim oAttendanceColumn As DataGridViewColumn = oColumnLookup_Att(oMeta.RepositoryGUID)
        If oMeta.IsExcluded Then
            oColumn.DefaultCellStyle.BackColor = kExcludedColor
            oAttendanceColumn.DefaultCellStyle.BackColor = kExcludedColor
        Else
            oColumn.DefaultCellStyle.BackColor = Color.White
            oAttendanceColumn.DefaultCellStyle.BackColor = Color.White
        End If
        Dim oGradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry
        For Each oRow As DataGridViewRow In oRMGrid.Rows
            If oRow.Tag Is Nothing = False Then
                bUpdateTotals = bForceTotalUpdate
                oGradeEntry = CType(oRow.Cells(oColumn.Index).Tag, Lorvonia.TTSessionLibrary.TTGradeEntry)
                If oGradeEntry IsNot Nothing Then
                    ' Only numeric cells are compared and updated; cells showing NOVALUE hold
                    ' strings and are left as they are.
                    If oRow.Cells(oColumn.Index).Value.GetType.Name = "Double" Then
                        If oGradeEntry.Score <> oRow.Cells(oColumn.Index).Value Then
                            oRow.Cells(oColumn.Index).Value = oGradeEntry.Score
                            bUpdateTotals = True
                        End If
                    End If
                    If oRow.Cells(oAttendanceColumn.Index).Value.GetType.Name = "Double" Then
                        If oGradeEntry.ParticipationPoints <> oRow.Cells(oAttendanceColumn.Index).Value Then
                            oRow.Cells(oAttendanceColumn.Index).Value = oGradeEntry.ParticipationPoints
                            bUpdateTotals = True
                        End If
                    End If
                End If
                If bUpdateTotals Then
                    UpdateParticipantTotals(oRow)
                End If
            End If
        Next
        ShowSessionHeaders(oMeta)
    End Sub

    ''' <summary>
    ''' Setup receives this form after InitializeComponent has created the pane and the other
    ''' controls.
    ''' </summary>
    Sub New()
        InitializeComponent()
        oRMPane.Setup(Me)
    End Sub

    ''' <summary>
    ''' Asks for a new manual session and places it after the selected session column, at the start
    ''' when the name column is selected, or at the end otherwise. The new session is added last,
    ''' moved if needed, the grid is rebuilt, and the new score column is selected. Example: with
    ''' sessions 0 to 3 and a column of session 1 selected, colPosition is 2, so the new session
    ''' moves from index 4 to index 2.
    ''' </summary>
    Private Sub AddManualColumn()
        Dim oAdd As frmAddManualSession
        Dim dblPoints As Double
        Dim dtNow As Date
        Dim dblWeight As Double
        Dim colPosition As Integer = -1

        If oRMGrid.SelectedColumns.Count > 0 Then
            If oRMGrid.SelectedColumns(0).Name = COL_NAME Then
                colPosition = 0
            Else
                Dim oSession As Lorvonia.TTSessionLibrary.TTSessionMetaData = CType(oRMGrid.SelectedColumns(0).Tag, Lorvonia.TTSessionLibrary.TTSessionMetaData)
                If oSession Is Nothing = False Then
                    colPosition = _Course.SessionIndex(oSession) + 1
                End If
            End If
        End If

        Dim strPointName As String
        Dim strDescription As String
        strPointName = My.Resources.Localization.Manual
        strDescription = ""
        dblWeight = "1"
        dtNow = Now
        dblPoints = _Course.DefAttendancePoints
        oAdd = New frmAddManualSession

        ' Cancelling leaves the course unchanged.
        If oAdd.Display(True, strPointName, strDescription, dblWeight, dblPoints, dtNow) = DialogResult.Cancel Then Exit Sub

        Dim oInfo As Turning.Repository.TTSessionInfo
        oInfo = _Course.Info.AddManual(strPointName, strDescription, dblWeight, dblPoints, dtNow)

        If colPosition > -1 Then
            _Course.MoveSession(_Course.SessionCount - 1, colPosition)
        End If

        'refresh
        ShowCourse(_Course)

        ' Columns can be selected only in a column selection mode, so the mode is set before the
        ' new column is selected.
        oRMGrid.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
        oColumnLookup(oInfo.RepositoryID).Selected = True

    End Sub

    ''' <summary>
    ''' Selects the score column of the session with this ID, or its attendance column when
    ''' Attendance is True; an unknown ID changes nothing. The selection is cleared and pending
    ''' events are processed before the grid switches to column mode.
    ''' </summary>
    Public Sub SelectSession(ByVal Id As Guid, ByVal Attendance As Boolean)
        If Not Attendance Then
            If oColumnLookup.ContainsKey(Id) Then
                oRMGrid.ClearSelection()
                System.Windows.Forms.Application.DoEvents()
                oRMGrid.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                oColumnLookup(Id).Selected = True
            End If
        Else
            If oColumnLookup_Att.ContainsKey(Id) Then
                oRMGrid.ClearSelection()
                System.Windows.Forms.Application.DoEvents()
                oRMGrid.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                oColumnLookup_Att(Id).Selected = True
            End If
        End If
    End Sub

    Public Sub ShowingAgain() Implements CYVIRO.iTTPhoenixChild.ShowingAgain

    End Sub

   
    ''' <summary>
    ''' Saves before opening the integration dialog, which receives the course and the settings, and
    ''' rebuilds the grid once the dialog closes.
    ''' </summary>
    Private Sub btnIntegration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIntegration.Click
        Save()
        Dim oLMS As New ELLEREN.frmLMS(ELLEREN.frmLMS.LMSActionType.AllActions, _Course, g_oSettings)
        oLMS.ShowDialog(Me)
        ShowCourse(_Course)
    End Sub

    ''' <summary>
    ''' Exports the session held in oSelectedSession with a chosen scheme; the scheme picked in the
    ''' dialog is stored back as the default.
    ''' </summary>
    Private Sub SessionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SessionToolStripMenuItem.Click
        Dim frm As New frmExportSessionByScheme()
        frm.Course = _Course
        frm.SessionMetaData = oSelectedSession
        frm.DefaultSchemeGuid = g_oSettings.ExportSchemeId
        frm.ShowDialog(Me)
        g_oSettings.ExportSchemeId = frm.DefaultSchemeGuid
    End Sub

    ''' <summary>
    ''' Passes the grid and the current header texts, so the export reflects whatever the labels
    ''' show at that moment: course totals or a selected session.
    ''' </summary>
    Private Sub OverviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OverviewToolStripMenuItem.Click
        Dim frmExport = New frmExportToCSV( _
                oRMGrid, _
                lblCourse.Text, _
                lblDateCreated.Text, _
                lblMainCount.Text, _
                lblParticipants.Text, _
                lblMaxPoints.Text, _
                lblAvgScore.Text, _
                _Course.Unassigned.Count, _
                _Course.RemovedList.Count, _
                g_oSettings)
        frmExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Pre-selects the participant only when a participant row is selected in row mode, and carries
    ''' over which point types, benchmark and scale the pane currently shows.
    ''' </summary>
    Private Sub ParticipantToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParticipantToolStripMenuItem.Click
        Dim frm As New frmStudentReportOptions()

        'participant passed from here
        frm.Course = _Course
        If (oRMGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect AndAlso oRMGrid.SelectedRows.Count > 0 AndAlso Not IsNothing(oRMGrid.SelectedRows(0).Tag)) Then
            frm.SelectedParticipant = CType(oRMGrid.SelectedRows(0).Tag, Lorvonia.TTSessionLibrary.TTParticipant)
        End If
        frm.chkPerformancePoints.Checked = oRMPane.chkPerformance.Checked OrElse oRMPane.chkPerformancePerSession.Checked
        frm.chkAttendancePoints.Checked = oRMPane.chkAttendance.Checked OrElse oRMPane.chkAttendancePerSession.Checked

        'show benchmark options if checked.
        frm.chkBenchmark.Checked = oRMPane.chkBenchmark.Checked
        frm.chkPerformanceScale.Checked = oRMPane.chkPerformanceIndex.Checked

        frm.ShowDialog()
    End Sub

    Private Sub btnOverview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOverview.Click
        ShowCourse(_Course)
    End Sub

    ''' <summary>
    ''' Participant reports need at least one master-list participant, and the session export needs
    ''' a selected session column.
    ''' </summary>
    Private Sub cmnuData_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuData.Opening
        If _Course.MasterList.Count = 0 Then
            ParticipantToolStripMenuItem.Enabled = False
        Else
            ParticipantToolStripMenuItem.Enabled = True
        End If
        If Not IsNothing(oSelectedSession) Then
            SessionToolStripMenuItem.Enabled = True
        Else
            SessionToolStripMenuItem.Enabled = False
        End If
    End Sub

    Public Sub DisplayHelp() Implements CYVIRO.iTTPhoenixChild.DisplayHelp
        TTUserControls.frmHelp.DisplayHelp(TTUserControls.frmHelp.eHelpType.ResultsManager)
    End Sub

    ''' <summary>
    ''' Always takes the first removed participant. The loop ends only because oRemovedPart.Remove() takes it
    ''' out of RemovedList.
    ''' </summary>
    Private Sub btnDeleteAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteAll.Click
        ' Nothing is deleted unless the user confirms.
        If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.DeleteAllRemovedWarning, MsgBoxStyle.OkCancel, My.Resources.Localization.DeleteAllRemoved, Me, My.Resources.Localization._Delete) = DialogResult.Cancel Then Exit Sub
        Dim oRemovedPart As Lorvonia.TTSessionLibrary.TTParticipant
        Dim oUnassignedPart As Lorvonia.TTSessionLibrary.TTParticipant
        Dim unassignedge As Lorvonia.TTSessionLibrary.TTGradeEntry
        While _Course.RemovedList.Count > 0
            oRemovedPart = _Course.RemovedList.Participants(0)
            ' Each grade entry of the removed participant is removed. An entry tied to a device is
            ' first unassigned, which returns an entry carrying that device, and the device gets
            ' an Unassigned participant if it does not already have one.
            For Each gradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry In _Course.GradeEntries(oRemovedPart)
                If Not String.IsNullOrEmpty(gradeEntry.AssignedDevice) Then
                    unassignedge = gradeEntry.Parent.UnassignDevice(gradeEntry)
                    oUnassignedPart = _Course.Unassigned.Participants(gradeEntry.AssignedDevice)
                    If oUnassignedPart Is Nothing Then
                        oUnassignedPart = _Course.Unassigned.AddParticipant()
                        oUnassignedPart.AssignDeviceID(unassignedge.AssignedDevice)
                    End If
                End If
                gradeEntry.Parent.RemoveGradeEntry(gradeEntry)
            Next
            oRemovedPart.Remove()
        End While
        ' The grid is rebuilt once, after all deletions.
        ShowCourse(_Course)
    End Sub

    Private Sub AddManualColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddManualColumnToolStripMenuItem.Click
        AddManualColumn()
    End Sub

    Private Sub ReorderGradeColumnsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReorderGradeColumnsToolStripMenuItem.Click
        ReorderGradeColumns()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid only when the dialog was not cancelled; the dialog is closed and disposed
    ''' in both cases.
    ''' </summary>
    Private Sub ReorderGradeColumns()
        Dim oReorderGradecolumns As New frmReorderGradeColumns()
        oReorderGradecolumns.LoadCourse(_Course)
        Dim oResult As DialogResult = oReorderGradecolumns.ShowDialog(Me)
        If oResult <> DialogResult.Cancel Then
            ShowCourse(_Course)
        End If
        oReorderGradecolumns.Close()
        oReorderGradecolumns.Dispose()
    End Sub


    ''' <summary>
    ''' Reordering is offered only when the course has two or more sessions.
    ''' </summary>
    Private Sub cmnuColumns_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuColumns.Opening
        If _Course.SessionCount > 1 Then
            ReorderGradeColumnsToolStripMenuItem.Enabled = True
        Else
            ReorderGradeColumnsToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The tooltip repeats the header text, so text cut off by the label's width can still be read.
    ''' </summary>
    Private Sub lblPaneHeader_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPaneHeader.TextChanged
        tips.SetToolTip(pnlPaneHeader, lblPaneHeader.Text)
    End Sub
End Class

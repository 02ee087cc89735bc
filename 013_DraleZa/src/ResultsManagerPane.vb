' Shows the details pane beside the results grid of an `frmResultsManager`. The pane covers
' whichever item is selected: the course, one session, one participant, one unassigned device, or
' one grade entry. Each `Show*` method stores its item in one of five context fields, clears the
' other four, and shows only the matching panel. Edit and button handlers write changes back to
' that item, then ask the owner form to refresh its grid rows, columns or header. `Setup` must run
' before any `Show*` method or handler, because nearly all of them go through `_ResultsManager`.
' Panel expansion and column checkbox states are mirrored into `Common.g_oSettings`.
Imports System.ComponentModel
Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary

Friend Class ResultsManagerPane
    ''' <summary>
    ''' Owner form, assigned in `Setup`. Its `_Course`, grid `oRMGrid`, `oRowLookup` and update
    ''' methods are what every view and handler below works through.
    ''' </summary>
    Private _ResultsManager As frmResultsManager
    ''' <summary>
    ''' While True, the column checkbox handlers still save their setting but skip
    ''' `UpdateColumnsShown`. This lets several boxes be set in a row without one grid relayout per
    ''' box.
    ''' </summary>
    Private _ColumnUpdate As Boolean = False
    ''' <summary>
    ''' Set only by `ShowCourse`, so a non-Nothing value means the course view is showing. The
    ''' course data used elsewhere comes from `_ResultsManager._Course`, not from this field.
    ''' </summary>
    Private _Course As Turning.Repository.TTCourse = Nothing
    Private _Meta As Lorvonia.TTSessionLibrary.TTSessionMetaData = Nothing
    Private _Participant As Lorvonia.TTSessionLibrary.TTParticipant = Nothing
    Private _Unassigned As Lorvonia.TTSessionLibrary.TTParticipant = Nothing
    Private _GradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry = Nothing

    ''' <summary>
    ''' Restores each collapsible panel's expanded state and each column checkbox from the saved
    ''' settings. If assigning `Expanded` raises `ExpandedChanged`, the handlers at the end of the
    ''' class write the same value straight back.
    ''' </summary>
    Friend Sub Setup(ByVal ResultsManager As frmResultsManager)
        _ResultsManager = ResultsManager
        Me.pnlAttendance.Expanded = Common.g_oSettings.ExpandAttendance
        Me.pnlBenchmark.Expanded = Common.g_oSettings.ExpandBenchmark
        Me.pnlGroups.Expanded = Common.g_oSettings.ExpandGroups
        Me.pnlParticipantDevices.Expanded = Common.g_oSettings.ExpandParticipantDevices
        Me.pnlPartInfo.Expanded = Common.g_oSettings.ExpandParticipantInfo
        Me.pnlPartOverview.Expanded = Common.g_oSettings.ExpandParticipantOverview
        Me.pnlSessionAttendance.Expanded = Common.g_oSettings.ExpandSessionAttendance
        Me.pnlSessionPerformance.Expanded = Common.g_oSettings.ExpandSessionPerformance
        Me.pnlViewOptions.Expanded = Common.g_oSettings.ExpandViewOptions
        Me.pnlAssignDevice.Expanded = Common.g_oSettings.ExpandAssignDevice
        Me.pnlNoDevice.Expanded = Common.g_oSettings.ExpandNoDevice
        Me.pnlGEPartInfo.Expanded = Common.g_oSettings.ExpandGEParticipantInfo
        Me.pnlGESession.Expanded = Common.g_oSettings.ExpandGESession
        Me.pnlGESessionUnassigned.Expanded = Common.g_oSettings.ExpandGESessionUnassigned
        Me.pnlGEOverview.Expanded = Common.g_oSettings.ExpandGEOverview
        Me.pnlSubmittedInfo.Expanded = Common.g_oSettings.ExpandSubmittedInfo

        ' Set around the checkbox assignments so each `CheckedChanged` handler only stores its
        ' setting. `Setup` itself never calls `UpdateColumnsShown`.
        _ColumnUpdate = True
        Me.chkAttendance.Checked = Common.g_oSettings.ShowAttendanceColumn
        Me.chkAttendancePerSession.Checked = Common.g_oSettings.ShowAttendanceColumnPerSession
        Me.chkPerformance.Checked = Common.g_oSettings.ShowPerformanceColumn
        Me.chkPerformancePerSession.Checked = Common.g_oSettings.ShowPerformanceColumnPerSession
        Me.chkBenchmark.Checked = Common.g_oSettings.ShowBenchmarkColumns
        Me.chkPerformanceIndex.Checked = Common.g_oSettings.ShowPerformanceIndexColumn
        Me.chkPossible.Checked = Common.g_oSettings.ShowPossibleColumn
        Me.chkPerformancePossible.Checked = Common.g_oSettings.ShowPerformancePossibleColumn
        Me.chkAttendancePossible.Checked = Common.g_oSettings.ShowAttendancePossibleColumn
        _ColumnUpdate = False
    End Sub

    ''' <summary>
    ''' Checks all nine column boxes with refresh suppressed, then relays the grid out once. The
    ''' flag is cleared only after `UpdateColumnsShown` returns.
    ''' </summary>
    Private Sub btnShowAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowAll.Click
        _ColumnUpdate = True
        Me.chkAttendance.Checked = True
        Me.chkAttendancePerSession.Checked = True
        Me.chkAttendancePossible.Checked = True
        Me.chkBenchmark.Checked = True
        Me.chkPossible.Checked = True
        Me.chkPerformanceIndex.Checked = True
        Me.chkPerformance.Checked = True
        Me.chkPerformancePerSession.Checked = True
        Me.chkPerformancePossible.Checked = True
        _ResultsManager.UpdateColumnsShown()
        _ColumnUpdate = False
    End Sub

    ''' <summary>
    ''' Acts only while the course view is showing, because `_Course` is Nothing in every other
    ''' view. The control's numeric `Value` is stored directly as the course default.
    ''' </summary>
    Private Sub txtAttendancePoints_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtAttendancePoints.LostFocus
        If _Course IsNot Nothing Then
            _Course.DefAttendancePoints = Me.txtAttendancePoints.Value
        End If
    End Sub

    ''' <summary>
    ''' The threshold is typed as a percentage and stored as a fraction: entering 75 stores 0.75.
    ''' `ShowCourse` multiplies by 100 to reverse this.
    ''' </summary>
    Private Sub txtThreshold_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtThreshold.LostFocus
        If _Course IsNot Nothing Then
            _Course.DefAttendanceThreshold = CDbl(Me.txtThreshold.Text) / 100
        End If
    End Sub

    ''' <summary>
    ''' After the course benchmark changes, `BenchmarkChanged` is called so the owner form can
    ''' recompute whatever depends on it.
    ''' </summary>
    Private Sub txtBenchmark_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtBenchmark.LostFocus
        If _Course IsNot Nothing Then
            _Course.Benchmark = CDbl(Me.txtBenchmark.Text)
            _ResultsManager.BenchmarkChanged()
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lblSessionCount.DisplayString(My.Resources.Localization.XofX, 0, 0)
        ' Each overview label starts with zero of zero, and the percentage starts at 0.00. The
        ' pane therefore reads as empty until `ShowParticipant` or `ShowUnassignedDevice` fills in
        ' real totals.
        lblAttendancePoints.DisplayString(My.Resources.Localization.XofX, 0, 0)
        lblPerformancePoints.DisplayString(My.Resources.Localization.XofX, 0, 0)
        lblTotalPoints.DisplayString(My.Resources.Localization.XofX, 0, 0)
        lblTotalPercentage.Text = DisplayString(My.Resources.Localization.XPercent, FormatNumber(0, 2))
    End Sub

    ''' <summary>
    ''' Switches to the course view. `_Course` becomes the only non-Nothing context field, which is
    ''' what enables the three course `LostFocus` handlers above.
    ''' </summary>
    Public Sub ShowCourse(ByVal oCourse As Turning.Repository.TTCourse)
        _Course = oCourse
        _Meta = Nothing
        _Participant = Nothing
        _Unassigned = Nothing
        _GradeEntry = Nothing

        Me.pnlSession.Visible = False
        Me.pnlCourse.Visible = True
        Me.pnlParticipant.Visible = False
        Me.pnlGradeEntry.Visible = False
        Me.pnlNoEntry.Visible = False
        _ResultsManager.lblPaneHeader.Text = My.Resources.Localization.Overview
        txtAttendancePoints.Text = _Course.DefAttendancePoints
        ' Shows the stored fraction as a percentage, for example 0.75 as 75. This is the inverse
        ' of `txtThreshold_LostFocus`.
        txtThreshold.Text = _Course.DefAttendanceThreshold * 100
        txtBenchmark.Text = _Course.Benchmark

    End Sub

    ''' <summary>
    ''' Switches to the session view for `oMeta`. `_Meta` becomes the only context field set, which
    ''' the session edit handlers check before writing.
    ''' </summary>
    Public Sub ShowSession(ByVal oMeta As Lorvonia.TTSessionLibrary.TTSessionMetaData)
        _Course = Nothing
        _Meta = oMeta
        _Participant = Nothing
        _Unassigned = Nothing
        _GradeEntry = Nothing

        Me.pnlCourse.Visible = False
        Me.pnlSession.Visible = True
        Me.pnlParticipant.Visible = False
        Me.pnlGradeEntry.Visible = False
        Me.pnlNoEntry.Visible = False
        _ResultsManager.lblPaneHeader.Text = _Meta.Name
        ' When this assignment changes the checkbox, `chkExcluded_CheckedChanged` runs, writing
        ' the same value back and calling `UpdateSession` while the view is being shown.
        Me.chkExcluded.Checked = _Meta.IsExcluded
        Me.txtMaxPoints.Text = _Meta.Points
        Me.txtSessionAttendance.Text = _Meta.ParticipationPoints
        ' The participation threshold is stored as a fraction and displayed as a percentage, for
        ' example 0.5 as 50.
        Me.txtSessionThreshold.Text = _Meta.ParticipationThreshold * 100
        ' Manual sessions get the edit and delete buttons. Every other session type gets the
        ' make-permanent panel instead.
        If oMeta.SessionType = Lorvonia.TTSessionLibrary.TTSessionType.Manual Then
            pnlMakePermanent.Visible = False
            pnlManualSessionButtons.Visible = True
        Else
            pnlMakePermanent.Visible = True
            pnlManualSessionButtons.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Fills `cboAssignableParticipants2` for one unassigned grade entry. It offers master-list
    ''' participants who have a grade entry in the same session (`oGE.Parent`) with no device on it,
    ''' so the entry can be moved onto them.
    ''' </summary>
    Private Sub ShowAssignableParticipants(ByVal oGE As Lorvonia.TTSessionLibrary.TTGradeEntry)
        Dim oList As New List(Of DictionaryEntry)

        ' The prompt entry carries a Nothing value. `UnassignedSorter` keeps it at index 0, and
        ' the selection handler treats index 0 as "nothing chosen".
        oList.Add(New DictionaryEntry(My.Resources.Localization.ChooseParticipant, Nothing))
        For Each oPart As Lorvonia.TTSessionLibrary.TTParticipant In _ResultsManager._Course.MasterList.Participants
            ' Participants with no grade entry in this session get no list entry at all.
            Dim oGradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry = oGE.Parent.GradeEntry(oPart.ID)
            If oGradeEntry IsNot Nothing Then
                'DG 03/19/2013 - changed comparison to include null values
                If oGradeEntry.AssignedDevice Is Nothing OrElse oGradeEntry.AssignedDevice = "" Then
                    oList.Add(New DictionaryEntry(oPart.DisplayName, oPart))
                End If
            End If
        Next
        oList.Sort(New UnassignedSorter)
        Me.cboAssignableParticipants2.DataSource = oList
        Me.cboAssignableParticipants2.DisplayMember = "Key"
        Me.cboAssignableParticipants2.ValueMember = "Value"

        ' The assign button stays disabled until the user picks a real participant, at an index
        ' above 0.
        Me.btnAssignEntry.Enabled = False
    End Sub
    ''' <summary>
    ''' Fills `cboAssignableParticipants` for an unassigned device. Only master-list participants
    ''' who hold no device in any session where this device has a grade entry are kept. Example: the
    ''' device answered sessions A and B, P has a device in A, Q has entries in both without
    ''' devices, and R has no entry in A. Then P is dropped, while Q and R are kept.
    ''' </summary>
    Private Sub ShowAssignableParticipants(ByVal oGrades As List(Of TTGradeEntry))
        Dim oList As List(Of DictionaryEntry)

        ' Works on a copy so that the `RemoveAt` calls below never change the master list itself.
        Dim oPartList As New List(Of TTParticipant)
        For Each o As TTParticipant In _ResultsManager._Course.MasterList.Participants
            oPartList.Add(o)
        Next
        For Each oGradeEntry As TTGradeEntry In oGrades
            Dim i As Integer = 0
            ' `i` advances only when the participant is kept. `RemoveAt` shifts the next
            ' participant into slot `i`, so advancing after a removal would skip it.
            While (i < oPartList.Count)
                Dim o As TTGradeEntry = oGradeEntry.Parent.GradeEntry(oPartList(i).ID)
                If o Is Nothing Then
                    i += 1
                ElseIf o.AssignedDevice Is Nothing OrElse o.AssignedDevice = "" Then
                    i += 1
                Else
                    oPartList.RemoveAt(i)
                End If
            End While
        Next
        oList = New List(Of DictionaryEntry)
        oList.Add(New DictionaryEntry(My.Resources.Localization.ChooseParticipant, Nothing))
        For Each o As TTParticipant In oPartList
            oList.Add(New DictionaryEntry(o.DisplayName, o))
        Next
        ' The same sorter as the other overload puts the prompt entry first, and this combo's
        ' selection handler depends on that.
        oList.Sort(New UnassignedSorter)
        Me.cboAssignableParticipants.DataSource = oList
        Me.cboAssignableParticipants.DisplayMember = "Key"
        Me.cboAssignableParticipants.ValueMember = "Value"

        Me.btnAssignParticipant.Enabled = False
    End Sub

    ''' <summary>
    ''' Shows the participant view for a device with no registered owner. Its totals come from every
    ''' grade entry recorded under the device ID, ignoring excluded sessions. Manual-session points
    ''' and other session points are summed separately, then combined for the performance and total
    ''' lines.
    ''' </summary>
    Public Sub ShowUnassignedDevice(ByVal ounassigned As Lorvonia.TTSessionLibrary.TTParticipant)
        Dim SessionsAnswered As Integer = 0
        Dim iattendancescored As Double = 0
        Dim iattendancepossible As Double = 0
        Dim isessionpointscored As Double = 0
        Dim isessionpointspossible As Double = 0
        Dim imanualpointscored As Double = 0
        Dim imanualpointspossible As Double = 0

        _Course = Nothing
        _Meta = Nothing
        _Participant = Nothing
        _Unassigned = ounassigned
        _GradeEntry = Nothing


        Me.pnlCourse.Visible = False
        Me.pnlSession.Visible = False
        Me.pnlParticipant.Visible = True
        Me.pnlGradeEntry.Visible = False
        Me.pnlNoEntry.Visible = False

        Me.pnlUnremove.Visible = False
        Me.pnlAssignDevice.Visible = True

        Me.pnlParticipantDevices.Visible = False

        Me.pnlGroups.Visible = False
        Me.pnlPartInfo.Visible = False

        _ResultsManager.lblPaneHeader.Text = My.Resources.Localization.UnassignedDeviceView


        Dim oGradeEntries As List(Of TTGradeEntry) = _ResultsManager._Course.GradeEntriesByUnassignedDevice(ounassigned.AssignedDeviceID)
        For Each ogradeentry In oGradeEntries
            If Not ogradeentry.Parent.IsExcluded Then
                ' Here manual sessions with a score also count toward sessions answered, whereas
                ' `ShowParticipant` counts only non-manual ones.
                If ogradeentry.HasScore Then SessionsAnswered += 1
                If ogradeentry.Parent.SessionType = Lorvonia.TTSessionLibrary.TTSessionType.Manual Then
                    imanualpointscored += ogradeentry.Score
                    imanualpointspossible += ogradeentry.Parent.Points
                Else
                    isessionpointscored += ogradeentry.Score
                    isessionpointspossible += ogradeentry.Parent.Points
                End If
                iattendancescored += ogradeentry.ParticipationPoints
                iattendancepossible += ogradeentry.Parent.ParticipationPoints
            End If

        Next

        ' An unassigned device has no name or user ID of its own to edit, so these fields are
        ' read-only in this view.
        Me.txtFirstName.Enabled = False
        Me.txtLastName.Enabled = False
        Me.txtUserID.Enabled = False

        lblDeviceID.Text = DisplayString(My.Resources.Localization.DeviceIDX, _Unassigned.AssignedDeviceID)


        '-----------------------
        Me.pnlPartOverview.Visible = True

        Me.pnlRemoveParticipant.Visible = False
        ' The count is shown against `IncludedSessionCount` of the whole course, for example 3 of
        ' 5.
        Me.lblSessionCount.DisplayString(My.Resources.Localization.XofX, SessionsAnswered, _ResultsManager._Course.IncludedSessionCount)
        Me.lblAttendancePoints.DisplayString(My.Resources.Localization.XofX, iattendancescored, iattendancepossible)
        Me.lblPerformancePoints.DisplayString(My.Resources.Localization.XofX, isessionpointscored + imanualpointscored, isessionpointspossible + imanualpointspossible)
        Me.lblTotalPoints.DisplayString(My.Resources.Localization.XofX, imanualpointscored + iattendancescored + isessionpointscored, imanualpointspossible + iattendancepossible + isessionpointspossible)
        ' The check prevents dividing by zero when there is nothing possible. For example, 30
        ' scored of 40 possible shows 75.00, while 0 possible shows 0.00.
        If (imanualpointspossible + iattendancepossible + isessionpointspossible) <> 0 Then
            Me.lblTotalPercentage.Text = DisplayString(My.Resources.Localization.XPercent, FormatNumber((imanualpointscored + iattendancescored + isessionpointscored) * 100 / (imanualpointspossible + iattendancepossible + isessionpointspossible), 2))
        Else
            Me.lblTotalPercentage.Text = DisplayString(My.Resources.Localization.XPercent, FormatNumber(0, 2))
        End If

        ' A master-list participant found under this device ID means the device is already
        ' registered. In that case the "registered to" panel replaces the assignment list.
        ' Otherwise the candidates from `ShowAssignableParticipants` are listed.
        If _ResultsManager._Course.MasterList.Participants(_Unassigned.AssignedDeviceID) IsNot Nothing Then
            Dim oOwner As Lorvonia.TTSessionLibrary.TTParticipant = _ResultsManager._Course.MasterList.Participants(_Unassigned.AssignedDeviceID)
            lblNoDevice.Text = DisplayString(My.Resources.Localization.DeviceRegisteredToX, oOwner.DisplayName)
            pnlAssignDevice.Visible = False
            pnlNoDevice.Visible = True
        Else
            pnlAssignDevice.Visible = True
            pnlNoDevice.Visible = False
            ShowAssignableParticipants(oGradeEntries)
        End If

    End Sub

    ''' <summary>
    ''' Shows one participant, from either the master list or the removed list. It fills the name
    ''' fields, sums their grade entries the same way as `ShowUnassignedDevice`, lists their groups
    ''' and devices, and sets which edits are allowed.
    ''' </summary>
    Public Sub ShowParticipant(ByVal oPart As Lorvonia.TTSessionLibrary.TTParticipant)
        Dim SessionsAnswered As Integer = 0
        Dim iattendancescored As Double = 0
        Dim iattendancepossible As Double = 0
        Dim isessionpointscored As Double = 0
        Dim isessionpointspossible As Double = 0
        Dim imanualpointscored As Double = 0
        Dim imanualpointspossible As Double = 0

        _Course = Nothing
        _Meta = Nothing
        ' `_Participant` must be set before the call to `ShowDevices` at the end, which reads it.
        _Participant = oPart
        _Unassigned = Nothing
        _GradeEntry = Nothing

        Me.pnlCourse.Visible = False
        Me.pnlSession.Visible = False
        Me.pnlParticipant.Visible = True
        Me.pnlGradeEntry.Visible = False
        Me.pnlNoEntry.Visible = False

        Me.pnlNoDevice.Visible = False
        Me.pnlAssignDevice.Visible = False
        Me.pnlParticipantDevices.Visible = True

        Me.pnlPartInfo.Visible = True

        Me.pnlUnremove.Visible = False
        Me.txtFirstName.Text = oPart.FirstName
        Me.txtLastName.Text = oPart.LastName
        Me.txtUserID.Text = oPart.Userinfo

        For Each ogradeentry In _ResultsManager._Course.GradeEntries(oPart)
            If Not ogradeentry.Parent.IsExcluded Then
                ' Only non-manual sessions with a score count toward sessions answered. Manual
                ' points still go into the point totals.
                If ogradeentry.HasScore AndAlso Not (ogradeentry.Parent.SessionType = Lorvonia.TTSessionLibrary.TTSessionType.Manual) Then SessionsAnswered += 1
                If ogradeentry.Parent.SessionType = Lorvonia.TTSessionLibrary.TTSessionType.Manual Then
                    imanualpointscored += ogradeentry.Score
                    imanualpointspossible += ogradeentry.Parent.Points
                Else
                    isessionpointscored += ogradeentry.Score
                    isessionpointspossible += ogradeentry.Parent.Points
                End If
                iattendancescored += ogradeentry.ParticipationPoints
                iattendancepossible += ogradeentry.Parent.ParticipationPoints
            End If
        Next

        ' A participant whose parent is the removed list is shown read-only with the unremove
        ' panel, and devices cannot be added.
        If oPart.Parent Is _ResultsManager._Course.RemovedList Then
            Me.pnlUnremove.Visible = True
            Me.txtFirstName.Enabled = False
            Me.txtLastName.Enabled = False
            Me.txtUserID.Enabled = False
            Me.pnlRemoveParticipant.Visible = False
            Me.btnAddDevice.Enabled = False ' DG 2013-03-19 - Since there is no creation via the single screen, disabling this btn in removed screen
            _ResultsManager.lblPaneHeader.Text = My.Resources.Localization.RemovedParticipantView
        Else
            ' Each name field is editable only when the master list has the matching header
            ' column.
            Me.txtFirstName.Enabled = _ResultsManager._Course.MasterList.HeaderExists("firstname")
            Me.txtLastName.Enabled = _ResultsManager._Course.MasterList.HeaderExists("lastname")
            Me.txtUserID.Enabled = _ResultsManager._Course.MasterList.HeaderExists("userid")
            Me.pnlRemoveParticipant.Visible = True
            Me.btnAddDevice.Enabled = True
            _ResultsManager.lblPaneHeader.Text = My.Resources.Localization.ParticipantView
        End If
        '-----------------------
        Dim dTotalPossible As Double = imanualpointspossible + iattendancepossible + isessionpointspossible
        Me.pnlPartOverview.Visible = True
        Me.lblSessionCount.DisplayString(My.Resources.Localization.XofX, SessionsAnswered, _ResultsManager._Course.IncludedSessionCount)
        Me.lblAttendancePoints.DisplayString(My.Resources.Localization.XofX, iattendancescored, iattendancepossible)
        Me.lblPerformancePoints.DisplayString(My.Resources.Localization.XofX, imanualpointscored + isessionpointscored, imanualpointspossible + isessionpointspossible)
        Me.lblTotalPoints.DisplayString(My.Resources.Localization.XofX, imanualpointscored + iattendancescored + isessionpointscored, dTotalPossible)
        ' Guards against division by zero: 0 possible points shows 0.00 rather than dividing.
        If dTotalPossible <> 0 Then
            Me.lblTotalPercentage.Text = DisplayString(My.Resources.Localization.XPercent, FormatNumber((imanualpointscored + iattendancescored + isessionpointscored) * 100 / dTotalPossible, 2))
        Else
            Me.lblTotalPercentage.Text = DisplayString(My.Resources.Localization.XPercent, FormatNumber(0, 2))
        End If


        Me.lstGroups.DataSource = oPart.GetGroups
        ' A participant in no groups has the groups panel hidden instead of shown empty.
        If Me.lstGroups.Items.Count = 0 Then
            'No groups, hide
            Me.pnlGroups.Visible = False
        Else
            Me.pnlGroups.Visible = True
        End If

        ShowDevices()

    End Sub

    ''' <summary>
    ''' Shows one grade entry, meaning one participant in one session. A Nothing entry shows the
    ''' no-entry panel. An entry with an empty participant ID belongs to an unassigned device, and
    ''' shows what that device submitted plus the participants it can be moved to.
    ''' </summary>
    Public Sub ShowGradeEntry(ByVal oGE As Lorvonia.TTSessionLibrary.TTGradeEntry)
        _Course = Nothing
        _Meta = Nothing
        _Participant = Nothing
        _Unassigned = Nothing
        _GradeEntry = oGE

        Me.pnlCourse.Visible = False
        Me.pnlSession.Visible = False
        Me.pnlParticipant.Visible = False
        Me.pnlGradeEntry.Visible = True
        Me.pnlNoEntry.Visible = False

        If _GradeEntry Is Nothing Then
            Me.pnlGradeEntry.Visible = False
            Me.pnlNoEntry.Visible = True
            Me.pnlSubmittedInfo.Visible = False
            _ResultsManager.lblPaneHeader.Text = ""
            Exit Sub
        End If
        ' An empty participant ID marks an entry recorded under a device with no owner.
        If _GradeEntry.ParticipantID = "" Then
            Me.pnlGEPartInfo.Visible = False
            Me.pnlGESession.Visible = False
            Me.pnlGEOverview.Visible = False
            Me.pnlGESessionUnassigned.Visible = True
            Me.pnlSubmittedInfo.Visible = True
            _ResultsManager.lblPaneHeader.Text = My.Resources.Localization.UnassignedSessionView
            Me.lblUnassignedDevice.Text = DisplayString(My.Resources.Localization.DeviceIDX, oGE.AssignedDevice)
            Me.txtDeviceFirstName.Text = oGE.DeviceFirstName
            Me.txtDeviceLastName.Text = oGE.DeviceLastName
            Me.txtDeviceUserId.Text = oGE.DeviceUserId
            ShowAssignableParticipants(_GradeEntry)
        Else
            Me.pnlGEPartInfo.Visible = True
            Me.pnlGESession.Visible = True
            Me.pnlGEOverview.Visible = True
            Me.pnlGESessionUnassigned.Visible = False
            _ResultsManager.lblPaneHeader.Text = My.Resources.Localization.ParticipantSessionView
            Me.pnlSubmittedInfo.Visible = False
            ' The entry belongs to a participant, so the name fields are filled from the course's
            ' participant with that ID.
            Dim oPart As Lorvonia.TTSessionLibrary.TTParticipant = _ResultsManager._Course.FindParticipant(oGE.ParticipantID)
            Me.txtGEFirstName.Text = oPart.FirstName
            Me.txtGELastName.Text = oPart.LastName
            Me.txtGEUserID.Text = oPart.Userinfo

            Me.lblSessionDevice.Text = DisplayString(My.Resources.Localization.DeviceIDX, oGE.AssignedDevice)

            ' In Visual Basic, comparing Nothing with "" gives True, so the first string test
            ' already covers a missing device. Removing is blocked for manual sessions and for
            ' entries without a device.
            If oGE.Parent.IsManual OrElse oGE.AssignedDevice = "" OrElse oGE.AssignedDevice Is Nothing Then
                Me.btnRemoveEntry.Enabled = False
            Else
                Me.btnRemoveEntry.Enabled = True
            End If

            Me.lblGradeQuestionValue.Text = DisplayString(My.Resources.Localization.XofX, oGE.ResponseCount, oGE.Parent.QuestionCount)
            ' The percentage is the entry total over the session's total points. For example, 8 of
            ' 10 shows 80.00, and a session worth 0 shows 0.00.
            If oGE.Parent.TotalPoints <> 0 Then
                Me.lblPercentageValue.Text = DisplayString(My.Resources.Localization.XPercent, FormatNumber((oGE.Total / oGE.Parent.TotalPoints * 100), 2))
            Else
                Me.lblPercentageValue.Text = DisplayString(My.Resources.Localization.XPercent, FormatNumber(0, 2))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the device list from `_Participant.Devices`. A device can be added only while fewer
    ''' than 10 are listed and the participant is in the master list, so removed participants cannot
    ''' gain devices.
    ''' </summary>
    Private Sub ShowDevices()
        'Display the devices for the participant.
        Me.lstDevices.Items.Clear()
        For Each sDevice As String In _Participant.Devices
            Me.lstDevices.Items.Add(sDevice)
        Next
        If Me.lstDevices.Items.Count < 10 AndAlso _Participant.Parent Is _ResultsManager._Course.MasterList Then
            Me.btnAddDevice.Enabled = True
        Else
            Me.btnAddDevice.Enabled = False
        End If
        ' Right after `Items.Clear` nothing is selected, so in practice this turns the remove
        ' button off until the user picks a device.
        If Me.lstDevices.SelectedItem IsNot Nothing AndAlso Me.lstDevices.SelectedItem <> "" Then
            Me.btnRemoveDevice.Enabled = True
        Else
            Me.btnRemoveDevice.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Writes the exclusion flag and has the owner form refresh the session. The included and
    ''' excluded sessions feed the participant totals above.
    ''' </summary>
    Private Sub chkExcluded_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkExcluded.CheckedChanged
        _Meta.IsExcluded = chkExcluded.Checked
        _ResultsManager.UpdateSession(_Meta, True)
    End Sub
    Private Sub txtSessionAttendance_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSessionAttendance.LostFocus
        If _Meta IsNot Nothing Then
            _Meta.ParticipationPoints = CDbl(txtSessionAttendance.Text)
            _ResultsManager.UpdateSession(_Meta, True)
        End If
    End Sub
    ''' <summary>
    ''' The threshold is typed as a percentage and stored as a fraction. This edit passes False to
    ''' `UpdateSession`, where the other session edits pass True.
    ''' </summary>
    Private Sub txtSessionThreshold_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSessionThreshold.LostFocus
        If _Meta IsNot Nothing Then
            _Meta.ParticipationThreshold = CDbl(txtSessionThreshold.Text) / 100
            _ResultsManager.UpdateSession(_Meta, False)
        End If
    End Sub
    ''' <summary>
    ''' An empty box clears any override, and the recomputed points are shown again. A value equal
    ''' to the current points returns without calling `UpdateSession`. Anything else overrides the
    ''' maximum. For example, with 20 points, typing 20 does nothing and typing 25 calls
    ''' `OverrideMaxPoints(25)`.
    ''' </summary>
    Private Sub txtMaxPoints_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtMaxPoints.LostFocus
        If _Meta IsNot Nothing Then
            If txtMaxPoints.Text = "" Then
                _Meta.UnsetMaxPoints()
                txtMaxPoints.Text = _Meta.Points
            Else
                If (txtMaxPoints.Text = _Meta.Points) Then
                    Exit Sub
                Else
                    _Meta.OverrideMaxPoints(CDbl(txtMaxPoints.Text))
                End If
            End If
            _ResultsManager.UpdateSession(_Meta, True)
        End If
    End Sub

    ''' <summary>
    ''' Name edits apply only in participant view. `UpdateName` lets the owner form refresh how this
    ''' participant appears in the grid.
    ''' </summary>
    Private Sub txtFirstName_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtFirstName.LostFocus
        If _Participant IsNot Nothing Then
            _Participant.FirstName = txtFirstName.Text
            _ResultsManager.UpdateName(_Participant)
        End If
    End Sub

    Private Sub txtLastName_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtLastName.LostFocus
        If _Participant IsNot Nothing Then
            _Participant.LastName = txtLastName.Text
            _ResultsManager.UpdateName(_Participant)
        End If
    End Sub

    Private Sub txtUserID_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtUserID.LostFocus
        If _Participant IsNot Nothing Then
            _Participant.Userinfo = txtUserID.Text
            _ResultsManager.UpdateName(_Participant)
        End If
    End Sub

    ''' <summary>
    ''' Unassigns the selected device from the participant. If any of their grade entries used that
    ''' device, the user chooses between three outcomes. They can remove only the device, cancel, or
    ''' also move those entries to an unassigned-device participant.
    ''' </summary>
    Private Sub btnRemoveDevice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveDevice.Click
        Dim bFound As Boolean = False
        Dim i As Integer
        Dim bDeleteGrades As Boolean = False

        Dim oGradeEntries As List(Of TTGradeEntry) = _ResultsManager._Course.GradeEntries(_Participant)

        bFound = False
        bDeleteGrades = False
        ' The device is captured now because `ShowDevices` clears the list after unassigning. From
        ' then on `SelectedItem` is Nothing, yet the loop below still needs the device ID.
        Dim sDevice As String = CStr(Me.lstDevices.SelectedItem)
        If Me.lstDevices.SelectedItem IsNot Nothing Then
            ' Stops at the first grade entry using this device. Finding none skips the prompt and
            ' removes just the device.
            For i = 0 To oGradeEntries.Count - 1
                If oGradeEntries(i).AssignedDevice = Me.lstDevices.SelectedItem Then
                    bFound = True
                    Exit For
                End If
            Next

            If bFound Then
                ' The prompt's buttons map as follows: Button1 removes the device only, Button2
                ' cancels with nothing changed, and Button3 removes the device and its grade
                ' entries.
                Select Case CYVIRO.TTPrompt.ShowForm(My.Resources.Localization.RemoveDeviceAndGradeEntriesPrompt, Me.ProductName, My.Resources.Localization.RemoveDeviceOnly, My.Resources.Localization.Cancel, My.Resources.Localization.Yes, _ResultsManager)
                    Case CYVIRO.TTPrompt.ePromptResults.Button1
                        bDeleteGrades = False
                    Case CYVIRO.TTPrompt.ePromptResults.Button2
                        Exit Sub
                    Case CYVIRO.TTPrompt.ePromptResults.Button3
                        bDeleteGrades = True
                End Select
            End If

            If _ResultsManager._Course.UnassignDevice(_Participant, Me.lstDevices.SelectedItem) Then
                ShowDevices()

                'DG 02/19/2013 - Update list in the desired way... now removing assignment if chosen
                Dim oGradeEntry As TTGradeEntry
                Dim oUnassignedGradeEntry As TTGradeEntry
                Dim oUnassignedParticipant As TTParticipant
                ' For each entry recorded with the device, the session's `UnassignDevice` returns
                ' an entry under the device alone. An unassigned participant keyed by that device
                ' is then found, or created with a new grid row at index `MasterList.Count +
                ' Unassigned.Count`, and refreshed.
                If bDeleteGrades Then
                    For i = 0 To oGradeEntries.Count - 1
                        If oGradeEntries(i).AssignedDevice = sDevice Then

                            oGradeEntry = oGradeEntries(i)
                            oUnassignedGradeEntry = oGradeEntry.Parent.UnassignDevice(oGradeEntry)

                            oUnassignedParticipant = _ResultsManager._Course.Unassigned.Participants(oUnassignedGradeEntry.AssignedDevice)

                            If oUnassignedParticipant Is Nothing Then
                                oUnassignedParticipant = _ResultsManager._Course.Unassigned.AddParticipant()
                                oUnassignedParticipant.AssignDeviceID(oUnassignedGradeEntry.AssignedDevice)
                                _ResultsManager.AddParticipant(oUnassignedParticipant, False, _ResultsManager._Course.MasterList.Count + _ResultsManager._Course.Unassigned.Count)
                            End If
                            _ResultsManager.UpdateParticipant(oUnassignedParticipant)
                        End If

                    Next
                    ' The selected grid row still holds this participant in its `Tag`, so
                    ' refreshing it redraws their now smaller totals.
                    _ResultsManager.UpdateParticipant(_ResultsManager.oRMGrid.SelectedCells(0).OwningRow.Tag)
                End If

            End If
        End If
        ' The device list was rebuilt or left as it was, and either way no device is selected.
        ' Remove is turned off and add is re-evaluated with the 10-device limit.
        btnRemoveDevice.Enabled = False
        If Me.lstDevices.Items.Count < 10 AndAlso _Participant.Parent Is _ResultsManager._Course.MasterList Then
            Me.btnAddDevice.Enabled = True
        Else
            Me.btnAddDevice.Enabled = False
        End If
        _ResultsManager.UpdateName(_Participant)
    End Sub

    ''' <summary>
    ''' Remove needs a non-empty selected device. Add follows the same limit of fewer than 10
    ''' devices in the master list as `ShowDevices`.
    ''' </summary>
    Private Sub lstDevices_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstDevices.SelectedIndexChanged
        If Me.lstDevices.SelectedItem IsNot Nothing AndAlso Me.lstDevices.SelectedItem <> "" Then
            Me.btnRemoveDevice.Enabled = True
        Else
            Me.btnRemoveDevice.Enabled = False
        End If
        If Me.lstDevices.Items.Count < 10 AndAlso _Participant.Parent Is _ResultsManager._Course.MasterList Then
            Me.btnAddDevice.Enabled = True
        Else
            Me.btnAddDevice.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Asks for a device ID. Nothing means the dialog was cancelled, and a blank entry is ignored.
    ''' </summary>
    Private Sub btnAddDevice_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddDevice.Click
        Dim sDevice As String = CYVIRO.TTInputBox.ShowForm(My.Resources.Localization.AssignDeviceID, My.Resources.Localization.AssignDeviceIDPrompt, "", False, Nothing, Nothing, Nothing, Nothing, -1)
        If sDevice IsNot Nothing Then
            If Trim(sDevice) = "" Then Exit Sub

            ' An ID that already belongs to a master-list participant is refused before `Register`
            ' is tried.
            If _ResultsManager._Course.MasterList.Participants(sDevice) IsNot Nothing Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.DeviceIdAlreadyAssigned, MsgBoxStyle.OkOnly, My.Resources.Localization.DeviceIdInUse, Nothing, "OK")
                Exit Sub
            End If

            ' `Register` returning False leaves the list unchanged and reports the ID as not
            ' added.
            If _Participant.Register(sDevice) = True Then
                ShowDevices()
                _ResultsManager.UpdateName(_Participant)
            Else
                CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.DeviceIDXNotAdded, sDevice), MsgBoxStyle.OkOnly, Me.ProductName, Nothing, "OK")
            End If

        End If


    End Sub

    ''' <summary>
    ''' The scale dialog receives the current ranges and returns the ones to store. The benchmark
    ''' refresh then runs in every case.
    ''' </summary>
    Private Sub btnPerformanceScale_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPerformanceScale.Click
        Dim oScale As New frmPerformanceScale

        _ResultsManager._Course.Ranges = oScale.Display(_ResultsManager._Course.Ranges)
        _ResultsManager.BenchmarkChanged()

    End Sub

    Private Sub cboAssignableParticipants_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAssignableParticipants.SelectedIndexChanged
        ' Index 0 is always the prompt entry, because `UnassignedSorter` puts it first, so only a
        ' higher index enables the button.
        If Me.cboAssignableParticipants.SelectedIndex > 0 Then
            btnAssignParticipant.Enabled = True
        Else
            btnAssignParticipant.Enabled = False
        End If
    End Sub

    Private Sub cboAssignableParticipants2_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboAssignableParticipants2.SelectedIndexChanged
        If Me.cboAssignableParticipants2.SelectedIndex > 0 Then
            Me.btnAssignEntry.Enabled = True
        Else
            Me.btnAssignEntry.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The combo's value is the participant object itself, or Nothing for the prompt entry.
    ''' </summary>
    Private Sub btnAssignParticipant_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignParticipant.Click
        Dim oPart As Lorvonia.TTSessionLibrary.TTParticipant = CType(cboAssignableParticipants.SelectedValue, Lorvonia.TTSessionLibrary.TTParticipant)

        If oPart Is Nothing Then Exit Sub

        AssignDevice(oPart, _Unassigned)
    End Sub

    ''' <summary>
    ''' Moves a single unassigned grade entry onto the chosen participant's entry in the same
    ''' session. If the device then has no entries left, its grid row and participant are removed.
    ''' Selection finally moves to the chosen participant's cell in the same column.
    ''' </summary>
    Private Sub btnAssignEntry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAssignEntry.Click
        Dim oPart As Lorvonia.TTSessionLibrary.TTParticipant = CType(cboAssignableParticipants2.SelectedValue, Lorvonia.TTSessionLibrary.TTParticipant)
        Dim oGE As Lorvonia.TTSessionLibrary.TTGradeEntry
        Dim oRow As DataGridViewRow
        Dim oCol As DataGridViewColumn
        Dim oCell As DataGridViewCell

        If oPart Is Nothing Then Exit Sub

        ' A participant without an entry in this session cannot receive the grade, so nothing
        ' happens.
        oGE = _GradeEntry.Parent.GradeEntry(oPart.ID)
        If oGE Is Nothing Then Exit Sub
        ' Read from the selected row before the grid changes, since that row may be removed below.
        Dim oUnassignedPart As TTParticipant = CType(_ResultsManager.oRMGrid.SelectedCells(0).OwningRow.Tag, TTParticipant)
        oGE.Parent.AssignDeviceToParticipant(_GradeEntry, oGE)


        ' The source cell is blanked to "-" with no tag, because its grade now belongs to another
        ' participant.
        _ResultsManager.oRMGrid.SelectedCells(0).Tag = Nothing
        _ResultsManager.oRMGrid.SelectedCells(0).Value = "-"

        ' When no grade entries remain under the device, it no longer needs a row. It is removed
        ' from the grid and from the course, and the owner updates its unassigned state.
        If _ResultsManager._Course.GradeEntriesByUnassignedDevice(oUnassignedPart.AssignedDeviceID).Count = 0 Then
            _ResultsManager.RemoveParticipant(oUnassignedPart)
            oUnassignedPart.Remove()
            _ResultsManager.UpdateUnassignedState()
        End If
        ' Row and column are resolved before `UpdateParticipant`, so the cell selected afterwards
        ' is the moved grade in the chosen participant's row.
        oRow = _ResultsManager.oRowLookup(oGE.ParticipantID)
        oCol = _ResultsManager.oRMGrid.SelectedCells(0).OwningColumn
        oCell = _ResultsManager.oRMGrid.Item(oCol.Index, oRow.Index)
        _ResultsManager.UpdateParticipant(oPart)

        oCell.Selected = True

    End Sub

    ''' <summary>
    ''' Detaches a grade entry from its participant by moving it under its device. It returns the
    ''' cell for that entry in the device's row, in the column currently selected, so callers can
    ''' select it.
    ''' </summary>
    Private Function RemoveGradeEntry(ByVal GradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry) As DataGridViewCell
        Dim oGradeEntry As Lorvonia.TTSessionLibrary.TTGradeEntry
        Dim oPart As Lorvonia.TTSessionLibrary.TTParticipant
        Dim oRow As DataGridViewRow

        Dim oCell As DataGridViewCell

        oGradeEntry = GradeEntry.Parent.UnassignDevice(GradeEntry)
        ' Unassigned participants are keyed by device ID. A missing one is created and appended to
        ' the grid, and an existing row is looked up by that device ID.
        oPart = _ResultsManager._Course.Unassigned.Participants(oGradeEntry.AssignedDevice)

        If oPart Is Nothing Then
            oPart = _ResultsManager._Course.Unassigned.AddParticipant()
            oPart.AssignDeviceID(oGradeEntry.AssignedDevice)
            oRow = _ResultsManager.AddParticipant(oPart, False, _ResultsManager._Course.MasterList.Count + _ResultsManager._Course.Unassigned.Count)
        Else
            oRow = _ResultsManager.oRowLookup(oPart.AssignedDeviceID)
        End If

        _ResultsManager.UpdateParticipant(oPart)

        oCell = _ResultsManager.oRMGrid.Item(_ResultsManager.oRMGrid.SelectedCells(0).ColumnIndex, oRow.Index)
        Return oCell
    End Function

    ''' <summary>
    ''' After a yes/no confirmation, moves this grade entry to its device's unassigned row. The
    ''' original row is refreshed, and the returned cell is then selected.
    ''' </summary>
    Private Sub btnRemoveEntry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveEntry.Click
        Dim oCell As DataGridViewCell

        Dim result As Integer = CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.RemoveSessionPrompt, MsgBoxStyle.YesNo, "DraleZa", Nothing, "OK")
        If result = DialogResult.No Then Exit Sub

        oCell = RemoveGradeEntry(_GradeEntry)
        ' The selected cell still belongs to the original participant's row, so its `Tag`
        ' refreshes the participant who lost the entry.
        _ResultsManager.UpdateParticipant(_ResultsManager.oRMGrid.SelectedCells(0).OwningRow.Tag)
        oCell.Selected = True
    End Sub

    ''' <summary>
    ''' Gives the unassigned device to `oPart` only if the course accepts the assignment. The
    ''' unassigned row is then removed from the grid and the participant's row is selected.
    ''' </summary>
    Private Sub AssignDevice(ByVal oPart As Lorvonia.TTSessionLibrary.TTParticipant, ByVal oUnassigned As Lorvonia.TTSessionLibrary.TTParticipant)
        If _ResultsManager._Course.AssignDevice(oPart, oUnassigned.AssignedDeviceID) Then
            _ResultsManager.UpdateParticipant(oPart)
            _ResultsManager.RemoveParticipant(oUnassigned)
            _ResultsManager.oRowLookup(oPart.ID).Selected = True
            _ResultsManager.UpdateUnassignedState()
        End If
    End Sub

    ''' <summary>
    ''' Restores a removed participant by copying their information into a new master-list entry.
    ''' The removed copy is deleted from the list and the grid. The new row goes at index
    ''' `MasterList.Count - 1`, the last master position now that the new participant is counted.
    ''' </summary>
    Private Sub UnremoveParticipant(ByVal oPart As Lorvonia.TTSessionLibrary.TTParticipant)
        Dim Newpart As Lorvonia.TTSessionLibrary.TTParticipant

        Newpart = _ResultsManager._Course.MasterList.AddParticipant
        oPart.CopyInfoTo(Newpart, True)
        oPart.Remove()
        _ResultsManager.RemoveParticipant(oPart)
        _ResultsManager.AddParticipant(Newpart, True, _ResultsManager._Course.MasterList.Count - 1)
        _ResultsManager.oRowLookup(Newpart.ID).Selected = True
    End Sub
    ''' <summary>
    ''' Moves a participant to the removed list by copying them into it first. The new row is added
    ''' at the end of the grid, shown and selected only when the removed list is set to be visible.
    ''' The master-list entry is deleted afterwards, and the course view is rebuilt.
    ''' </summary>
    Private Sub RemoveParticipant(ByVal oPart As Lorvonia.TTSessionLibrary.TTParticipant)
        Dim oRow As DataGridViewRow
        Dim Newpart As Lorvonia.TTSessionLibrary.TTParticipant

        Newpart = _ResultsManager._Course.RemovedList.AddParticipant
        oPart.CopyInfoTo(Newpart, True)
        _ResultsManager.RemoveParticipant(oPart)
        oRow = _ResultsManager.AddParticipant(Newpart, False, _ResultsManager.oRMGrid.RowCount)
        oRow.Visible = Common.g_oSettings.ShowRemovedList
        oRow.Selected = Common.g_oSettings.ShowRemovedList

        oPart.Remove()

        _ResultsManager.ShowCourse(_ResultsManager._Course)
    End Sub
    ''' <summary>
    ''' Permanently deletes a participant after an OK/Cancel warning. Each grade entry that has a
    ''' device is first moved to that device's unassigned row through `RemoveGradeEntry`, so the
    ''' scores survive, and then the participant is removed.
    ''' </summary>
    Private Sub DeleteParticipant(ByVal oPart As Lorvonia.TTSessionLibrary.TTParticipant)
        If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.DeleteRemovedWarning, MsgBoxStyle.OkCancel, My.Resources.Localization.DeleteParticipant, Nothing, My.Resources.Localization._Delete) = DialogResult.Cancel Then Exit Sub

        For Each oGrade As TTGradeEntry In _ResultsManager._Course.GradeEntries(oPart)
            If Not String.IsNullOrEmpty(oGrade.AssignedDevice) Then RemoveGradeEntry(oGrade)
        Next
        oPart.Remove()
        _ResultsManager.RemoveParticipant(oPart)
    End Sub

    ''' <summary>
    ''' Creates a new master-list participant for the unassigned device and assigns the device to
    ''' them. The create dialog is pre-filled with names from the device's submitted data.
    ''' </summary>
    Private Sub btnCreateParticipant_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCreateParticipant.Click
        If Not _ResultsManager._Course.MasterList.CanAddParticipant(_Unassigned.AssignedDeviceID) Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.DeviceIDRegistered, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Exit Sub
        End If

        Dim oPopup As New frmCreateParticipant(_ResultsManager._Course.MasterList)
        Dim oResult As DialogResult
        Dim oPart As Lorvonia.TTSessionLibrary.TTParticipant


        oPopup.DeviceID = _Unassigned.AssignedDeviceID

        Dim oGE As Lorvonia.TTSessionLibrary.TTGradeEntry
        Dim oMaxCreateDate As Date = Date.MinValue
        ' Keeps the submitted names from the newest non-manual session in which the device sent
        ' any first name, last name or user ID. For example, entries from sessions created on days
        ' 1 and 3 with names pre-fill from day 3. A later session with all three blank is skipped.
        For Each oGE In _ResultsManager._Course.GradeEntriesByUnassignedDevice(_Unassigned.AssignedDeviceID)
            If Not oGE.Parent.IsManual AndAlso _
               oGE.Parent.DateCreated > oMaxCreateDate AndAlso _
               Trim(oGE.DeviceFirstName & oGE.DeviceLastName & oGE.DeviceUserId).Length > 0 Then
                oMaxCreateDate = oGE.Parent.DateCreated
                oPopup.FirstName = oGE.DeviceFirstName
                oPopup.LastName = oGE.DeviceLastName
                oPopup.UserId = oGE.DeviceUserId
            End If
        Next

        oResult = oPopup.ShowDialog()

        Select Case oResult
            Case DialogResult.OK
                oPart = _ResultsManager._Course.MasterList.AddParticipant
                ' The new participant gets a freshly generated GUID as their ID.
                oPart.ID = Lorvonia.TT.Utilities.PublicMethods.ShowGUID(System.Guid.NewGuid)
                oPart.Userinfo = oPopup.UserId
                oPart.FirstName = oPopup.FirstName
                oPart.LastName = oPopup.LastName

                ' The row is added at the last master-list index before `AssignDevice` runs,
                ' because `AssignDevice` looks the row up by ID in order to select it.
                _ResultsManager.AddParticipant(oPart, True, _ResultsManager._Course.MasterList.Count - 1)
                AssignDevice(oPart, _Unassigned)
            Case DialogResult.Cancel
        End Select
    End Sub

    ''' <summary>
    ''' Edits a manual session through its dialog. Points and attendance are compared with the
    ''' session after OK, and the session is updated only if either differs. Whether or not they
    ''' differ, the selected column is retitled with the session name and the session is selected
    ''' again.
    ''' </summary>
    Private Sub btnEditManual_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditManual.Click
        Dim oForm As New frmAddManualSession
        Dim dPoints As Double = 0
        Dim dAttendance As Double = 0

        dPoints = _Meta.Points
        dAttendance = _Meta.ParticipationPoints

        Select Case oForm.Display(False, _Meta.Name, _Meta.Description, dPoints, dAttendance, _Meta.DateCreated)
            Case DialogResult.OK
                If dPoints <> _Meta.Points OrElse dAttendance <> _Meta.ParticipationPoints Then
                    _Meta.OverrideMaxPoints(dPoints)
                    _Meta.ParticipationPoints = dAttendance
                    _ResultsManager.UpdateSession(_Meta, True)
                End If
                If _ResultsManager.oRMGrid.SelectedColumns.Count > 0 Then
                    _ResultsManager.oRMGrid.SelectedColumns(0).HeaderText = _Meta.Name
                End If
                _ResultsManager.SessionSelected(_Meta)
        End Select


    End Sub

    ''' <summary>
    ''' After a yes/no confirmation, the manual session is removed from the course info by its
    ''' repository GUID and the course view is rebuilt. A GUID with no matching session changes
    ''' nothing.
    ''' </summary>
    Private Sub btnDeleteManual_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteManual.Click
        Dim msg As Integer = CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.DeleteManualConfirm, MsgBoxStyle.YesNo, "DraleZa", Nothing, "OK")
        If msg = DialogResult.Yes Then
            Dim TTSessionInfo As Turning.Repository.TTSessionInfo = _ResultsManager._Course.Info.Session(_Meta.RepositoryGUID)
            If TTSessionInfo IsNot Nothing Then
                _ResultsManager._Course.Info.RemoveSession(TTSessionInfo)
                _ResultsManager.ShowCourse(_ResultsManager._Course)
            End If
        End If


    End Sub

    ''' <summary>
    ''' `_Participant` is the participant shown by `ShowParticipant`, whose removed-list view
    ''' exposes this button.
    ''' </summary>
    Private Sub btnUnremove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUnremove.Click
        UnremoveParticipant(_Participant)
    End Sub

    Private Sub btnRemoveParticipant_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemoveParticipant.Click
        RemoveParticipant(_Participant)
    End Sub
    Private Sub btnDeleteRemoved_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteRemoved.Click
        DeleteParticipant(_Participant)
    End Sub
    ''' <summary>
    ''' Orders the combo entries so the prompt entry, whose value is Nothing, always comes first,
    ''' and the rest follow by `StrComp` on their display keys. For example, the prompt with "Zed"
    ''' and "Amy" sorts as prompt, "Amy", "Zed".
    ''' </summary>
    Private Class UnassignedSorter
        Implements IComparer(Of DictionaryEntry)

        Public Function Compare(ByVal x As System.Collections.DictionaryEntry, ByVal y As System.Collections.DictionaryEntry) As Integer Implements System.Collections.Generic.IComparer(Of System.Collections.DictionaryEntry).Compare
            If x.Value Is Nothing AndAlso y.Value Is Nothing Then
                Return StrComp(x.Key, y.Key)
            ElseIf x.Value Is Nothing Then
                Return -1
            ElseIf y.Value Is Nothing Then
                Return 1
            End If
            Return StrComp(x.Key, y.Key)
        End Function
    End Class

    ''' <summary>
    ''' Every column checkbox handler stores its setting before testing `_ColumnUpdate`. That way
    ''' changes made by `Setup` and `btnShowAll` are still saved even though the relayout is
    ''' skipped.
    ''' </summary>
    Private Sub chkPerformancePerSession_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPerformancePerSession.CheckedChanged
        Common.g_oSettings.ShowPerformanceColumnPerSession = chkPerformancePerSession.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkBenchmark_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkBenchmark.CheckedChanged
        Common.g_oSettings.ShowBenchmarkColumns = chkBenchmark.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkPossible_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPossible.CheckedChanged
        Common.g_oSettings.ShowPossibleColumn = chkPossible.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkAttendance_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAttendance.CheckedChanged
        Common.g_oSettings.ShowAttendanceColumn = chkAttendance.Checked
        If Me._ColumnUpdate Then Exit Sub

        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkAttendancePerSession_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAttendancePerSession.CheckedChanged
        Common.g_oSettings.ShowAttendanceColumnPerSession = chkAttendancePerSession.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkPerformancePossible_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPerformancePossible.CheckedChanged
        Common.g_oSettings.ShowPerformancePossibleColumn = chkPerformancePossible.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkAttendancePossible_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAttendancePossible.CheckedChanged
        Common.g_oSettings.ShowAttendancePossibleColumn = chkAttendancePossible.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkPerformance_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPerformance.CheckedChanged
        Common.g_oSettings.ShowPerformanceColumn = chkPerformance.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    Private Sub chkPerformanceIndex_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkPerformanceIndex.CheckedChanged
        Common.g_oSettings.ShowPerformanceIndexColumn = chkPerformanceIndex.Checked
        If Me._ColumnUpdate Then Exit Sub
        _ResultsManager.UpdateColumnsShown()
    End Sub

    ''' <summary>
    ''' Every panel handler saves the panel's expanded state straight away, and `Setup` reads these
    ''' values back on the next load.
    ''' </summary>
    Private Sub pnlAttendance_ExpandedChanged() Handles pnlAttendance.ExpandedChanged
        Common.g_oSettings.ExpandAttendance = pnlAttendance.Expanded
    End Sub

    Private Sub pnlBenchmark_ExpandedChanged() Handles pnlBenchmark.ExpandedChanged
        Common.g_oSettings.ExpandBenchmark = pnlBenchmark.Expanded
    End Sub

    Private Sub pnlGroups_ExpandedChanged() Handles pnlGroups.ExpandedChanged
        Common.g_oSettings.ExpandGroups = pnlGroups.Expanded
    End Sub

    Private Sub pnlParticipantDevices_ExpandedChanged() Handles pnlParticipantDevices.ExpandedChanged
        Common.g_oSettings.ExpandParticipantDevices = pnlParticipantDevices.Expanded
    End Sub

    Private Sub pnlPartInfo_ExpandedChanged() Handles pnlPartInfo.ExpandedChanged
        Common.g_oSettings.ExpandParticipantInfo = pnlPartInfo.Expanded
    End Sub

    Private Sub pnlPartOverview_ExpandedChanged() Handles pnlPartOverview.ExpandedChanged
        Common.g_oSettings.ExpandParticipantOverview = pnlPartOverview.Expanded
    End Sub

    Private Sub pnlSessionAttendance_ExpandedChanged() Handles pnlSessionAttendance.ExpandedChanged
        Common.g_oSettings.ExpandSessionAttendance = pnlSessionAttendance.Expanded
    End Sub

    Private Sub pnlSessionPerformance_ExpandedChanged() Handles pnlSessionPerformance.ExpandedChanged
        Common.g_oSettings.ExpandSessionPerformance = pnlSessionPerformance.Expanded
    End Sub

    Private Sub pnlViewOptions_ExpandedChanged() Handles pnlViewOptions.ExpandedChanged
        Common.g_oSettings.ExpandViewOptions = pnlViewOptions.Expanded
    End Sub
    Private Sub pnlAssignDevice_ExpandedChanged() Handles pnlAssignDevice.ExpandedChanged
        Common.g_oSettings.ExpandAssignDevice = pnlAssignDevice.Expanded
    End Sub
    Private Sub pnlNoDevice_ExpandedChanged() Handles pnlNoDevice.ExpandedChanged
        Common.g_oSettings.ExpandNoDevice = pnlNoDevice.Expanded
    End Sub
    Private Sub pnlGEPartInfo_ExpandedChanged() Handles pnlGEPartInfo.ExpandedChanged
        Common.g_oSettings.ExpandGEParticipantInfo = pnlGEPartInfo.Expanded
    End Sub

    Private Sub pnlGESession_ExpandedChanged() Handles pnlGESession.ExpandedChanged
        Common.g_oSettings.ExpandGESession = pnlGESession.Expanded
    End Sub

    Private Sub pnlGESessionUnassigned_ExpandedChanged() Handles pnlGESessionUnassigned.ExpandedChanged
        Common.g_oSettings.ExpandGESessionUnassigned = pnlGESessionUnassigned.Expanded
    End Sub
    Private Sub pnlSubmittedInfo_ExpandedChanged() Handles pnlSubmittedInfo.ExpandedChanged
        Common.g_oSettings.ExpandSubmittedInfo = pnlSubmittedInfo.Expanded
    End Sub
    Private Sub pnlGEOverview_ExpandedChanged() Handles pnlGEOverview.ExpandedChanged
        Common.g_oSettings.ExpandGEOverview = pnlGEOverview.Expanded
    End Sub

    ''' <summary>
    ''' After a yes/no confirmation, asks the course to make the session's device assignments
    ''' permanent. A result of 0 is reported as a failure. Otherwise the course view is rebuilt and
    ''' the same session is selected again.
    ''' </summary>
    Private Sub btnMakePermanent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMakePermanent.Click
        Dim result As Integer
        Dim bAttendance As Boolean = False
        result = CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.UpdatePListFromSessionConfirm, MsgBoxStyle.YesNo, "DraleZa", Nothing, "OK")
        If result = DialogResult.Yes Then
            Dim oMeta As Lorvonia.TTSessionLibrary.TTSessionMetaData = _Meta
            ' Read before `ShowCourse` rebuilds the grid. Whether the selected column's name
            ' starts with "sa" is passed back to `SelectSession`.
            bAttendance = _ResultsManager.oRMGrid.SelectedColumns.Item(0).Name.StartsWith("sa")
            result = _ResultsManager._Course.MakeAssignmentsPermanent(oMeta)
            If result = 0 Then
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.UnableToAssignDevices, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
            Else
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.DeviceAssignmentSuccess, MsgBoxStyle.OkOnly, "DraleZa", Nothing, "OK")
                _ResultsManager.ShowCourse(_ResultsManager._Course)
                _ResultsManager.SelectSession(oMeta.RepositoryGUID, bAttendance)
            End If
        End If
    End Sub
End Class

' Runs an attendance check for a session. Opening the dialog creates a new attendance record and
' lists every current participant as absent. The first response or feedback from a participant's
' device moves them to the attended list. While the form is visible, a timer sorts whichever list
' the radio buttons select and brings the participant control into line with it. Participant-list
' events keep both lists and the key map in step. Closing the form names the record, then cancels
' it or closes polling and saves, and stores the layout.
Imports Lorvonia.TTSessionLibrary
Imports Lorvonia.TTResponseSources
Imports System.Windows.Forms
Imports Turning.Repository.TurningFileIO

Public Class frmAttendance
    Implements TTPollingObject

    Private WithEvents _session As Lorvonia.TTSessionLibrary.TTSession
    Private WithEvents _participantList As TTParticipantList
    Private WithEvents _channelManager As Lorvonia.TTResponseSources.TTChannelManager
    Private _responseSource As TTResponseSource
    Private _settings As iTTUserControlSettings
    Private _attendance As TTAttendance
    Private _absentList As New SortableBindingList(Of TTParticipant)
    Private _attendedList As New SortableBindingList(Of TTParticipant)
    ''' <summary>
    ''' Maps a participant key to True when attended and False when absent; a key is present exactly
    ''' while that participant sits in one of the two lists. SortedList.Add throws on a duplicate
    ''' key.
    ''' </summary>
    Private _knownDevices As New SortedList(Of Integer, Boolean)

    Public Event StartPolling As TTPollingObject.StartPollingEventHandler Implements TTPollingObject.StartPolling
    Public Event EndPolling As TTPollingObject.EndPollingEventHandler Implements TTPollingObject.EndPolling

    Public Sub New(settings As iTTUserControlSettings, ByVal session As Lorvonia.TTSessionLibrary.TTSession, responseSource As Lorvonia.TTResponseSources.TTResponseSource)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _settings = settings
        _session = session
        _participantList = session.ParticipantList
        _responseSource = responseSource
        _channelManager = responseSource.ChannelManager

    End Sub

    Private _sorter As New ParticipantSorter(ParticipantSorter.TTParticipantCompareType.DisplayName)
    ''' <summary>
    ''' Points at either _absentList or _attendedList, as chosen by the radio buttons; the refresh
    ''' timer renders only this list.
    ''' </summary>
    Private _currentList As SortableBindingList(Of TTParticipant)

    ''' <summary>
    ''' Resets all state on each call, so the key map and lists reflect only this attendance record.
    ''' The form is disposed once the dialog returns, so an instance serves one dialog.
    ''' </summary>
    Public Shadows Function ShowDialog(parent As Form) As System.Windows.Forms.DialogResult
        ' If this changes the check state, the CheckedChanged handler fires and clears the list
        ' control.
        btnAbsent.Checked = True
        _attendance = _session.AddAttendance()
        _absentList.Clear()
        _attendedList.Clear()
        _knownDevices.Clear()

        For Each participant In _session.Participants
            _absentList.Add(participant)
            _knownDevices.Add(participant.Key, False)
        Next

        txtName.Text = _attendance.Name

        ' Starting from an empty control lets the first timer tick rebuild it entirely from
        ' _currentList.
        lstParticipants.Clear()
        _absentList.Sort(_sorter)
        _currentList = _absentList

        lstParticipants.Font = New Drawing.Font(Font.FontFamily, _settings.AttendanceFontSize)
        UpdateConnectionInfo()

        Dim result = MyBase.ShowDialog(parent)
        MyBase.Dispose()
        Return result
    End Function


    ''' <summary>
    ''' These polling-interface members return fixed values, and their setters ignore input.
    ''' </summary>
    Public ReadOnly Property Answer(ByVal Index As Integer) As String Implements TTPollingObject.Answer
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property AnswerCount() As Integer Implements TTPollingObject.AnswerCount
        Get
            Return 10
        End Get
    End Property

    Public Property BulletStyle() As TTBulletStyle Implements TTPollingObject.BulletStyle
        Get
            Return TTBulletStyle.NUMERIC
        End Get
        Set(ByVal value As TTBulletStyle)
        End Set
    End Property

    ''' <summary>
    ''' Sets the attendance flag on every call, but moves lists only for a key still marked absent.
    ''' A repeat response finds True and changes nothing. A key not yet in the map gets only the
    ''' flag, which ParticipantList_AddedParticipant reads later to place it in the attended list.
    ''' </summary>
    Public Sub MarkParticipantAttended(responder As TTResponder)
        responder.Attended(_attendance) = True
        If _knownDevices.ContainsKey(responder.Participant.Key) AndAlso _knownDevices.Item(responder.Participant.Key) = False Then
            _knownDevices(responder.Participant.Key) = True
            _absentList.Remove(responder.Participant)
            _attendedList.Add(responder.Participant)
        End If
    End Sub

    Public Sub Feedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String) Implements TTPollingObject.Feedback
        ' The feedback text is ignored; any input from a device counts as presence.
        Dim responder = _session.AddResponder(DeviceID, Nothing, Nothing, Nothing, Nothing)
        MarkParticipantAttended(responder)
    End Sub

    Public Property IsPolling() As Boolean Implements TTPollingObject.IsPolling
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Sub UpdateConnectionInfo()
        ' Joins the multi-line connection text with "; " so it fits the single-line label.
        lblChannel.Text = Replace(_responseSource.ConnectionInfo, vbNewLine, "; ")

    End Sub

    Public Sub Response(ByVal Source As String, ByVal DeviceID As String, ByVal Response As String) Implements TTPollingObject.Response
        ' The response content is ignored, exactly as in Feedback.
        Dim responder = _session.AddResponder(DeviceID, Nothing, Nothing, Nothing, Nothing)
        MarkParticipantAttended(responder)
    End Sub
    Public Shadows ReadOnly Property Title() As String Implements TTPollingObject.Title
        Get
            Return Text
        End Get
    End Property

    ''' <summary>
    ''' The name is saved in both branches. The record is cancelled only when the close was not
    ''' user-initiated and the result is Cancel. Otherwise polling is closed, and the session is
    ''' saved only when ClosePolling returns True.
    ''' </summary>
    Private Sub frmAttendance_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _attendance.Name = txtName.Text
        If e.CloseReason <> CloseReason.UserClosing AndAlso Me.DialogResult = Windows.Forms.DialogResult.Cancel Then
            _attendance.Cancel()
        Else
            If _attendance.ClosePolling() Then
                SaveSessionData(_session)
            End If
        End If
        ' Raised on every close, after the record has been settled.
        RaiseEvent EndPolling()
        _settings.SaveFormLocation(Me)
        ' CInt rounds the font size, so 12.75 is stored as 13.
        _settings.AttendanceFontSize = CInt(lstParticipants.Font.Size)
    End Sub

    Private Sub frmAttendance_Load(sender As Object, e As EventArgs) Handles Me.Load
        TopMost = True
        BringToFront()
        _settings.LoadFormLocation(Me)
        ' Passes this form as the polling object, so that responses arrive through Response and
        ' Feedback.
        RaiseEvent StartPolling(Me)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Setting DialogResult on a modal form closes it, so FormClosing decides the outcome.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Closes with OK, so FormClosing takes the ClosePolling and save path.
    ''' </summary>
    Public Sub OnEndPolling() Implements TTPollingObject.OnEndPolling
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
  
    Private Sub btnAttended_CheckedChanged(sender As Object, e As EventArgs) Handles btnAttended.CheckedChanged
        If btnAttended.Checked Then
            lstParticipants.Clear()
            ' Copies the button's accessible name, so assistive tools announce which list is
            ' shown.
            lstParticipants.AccessibleName = btnAttended.AccessibleName
            _currentList = _attendedList
        End If
    End Sub

    Private Sub btnAbsent_CheckedChanged(sender As Object, e As EventArgs) Handles btnAbsent.CheckedChanged
        If btnAbsent.Checked Then
            lstParticipants.Clear()
            lstParticipants.AccessibleName = btnAbsent.AccessibleName
            _currentList = _absentList
        End If
    End Sub
    Public ReadOnly Property OverrideHTML() As String _
           Implements TTPollingObject.OverrideHTML
        Get
            Return My.Resources.Localization.AttendanceHTML
        End Get
    End Property


    ''' <summary>
    ''' Handles participants that appear after the dialog opened. Keys already in the map are
    ''' skipped, so nobody is listed twice.
    ''' </summary>
    Private Sub ParticipantList_AddedParticipant(oPart As Lorvonia.TTSessionLibrary.TTParticipant) Handles _participantList.AddedParticipant
        If _knownDevices.ContainsKey(oPart.Key) Then
            ' ignore this device because it is already processed
        Else
            ' Catches participants whose flag was set by MarkParticipantAttended before this event
            ' arrived.
            If oPart.Attended(_attendance) Then
                ' if already attended the session then add to attendedlist and ignore rest of code.
                _knownDevices.Add(oPart.Key, True)
                _attendedList.Add(oPart)
            Else
                _knownDevices.Add(oPart.Key, False)
                _absentList.Add(oPart)
            End If
        End If
    End Sub

    Private Sub ParticipantList_RemovedParticipant(participant As TTParticipant) Handles _participantList.RemovedParticipant
        If Not _knownDevices.ContainsKey(participant.Key) Then
            ' ignore this device because it is not processed
        Else
            ' The stored flag tells which list holds the participant.
            If _knownDevices.Item(participant.Key) Then
                _attendedList.Remove(participant)
            Else
                _absentList.Remove(participant)
            End If
            _knownDevices.Remove(participant.Key)
        End If
    End Sub

    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        ' Button captions show live counts of each list.
        btnAbsent.Text = Common.DisplayString(My.Resources.Localization.AbsentX, CStr(_absentList.Count))
        btnAttended.Text = Common.DisplayString(My.Resources.Localization.PresentX, CStr(_attendedList.Count))
        ' The merge below depends on _currentList being sorted by display name.
        _currentList.Sort(_sorter)
        Dim index = 0
        Dim comparison = 0
        While index < _currentList.Count
            If index >= lstParticipants.Count Then
                lstParticipants.Add(_currentList(index))
            Else
                ' Equal names compare as 0 and leave the control entry in place, so the two lists
                ' advance together.
                comparison = String.Compare(_currentList(index).DisplayName, lstParticipants(index).DisplayName)
                If comparison < 0 Then
                    lstParticipants.Insert(index, _currentList(index))
                ElseIf comparison > 0 Then ' greater than
                    ' Drops a control entry absent from the list. For example, with control [Ann,
                    ' Bo, Cy] and list [Ann, Cy], index 1 compares Cy > Bo and removes Bo. The
                    ' decrement then retries index 1, where Cy matches.
                    lstParticipants.RemoveAt(index)
                    index -= 1
                End If
            End If
            index += 1
        End While
        ' Removes trailing control entries beyond the list's length, such as names that have moved
        ' to the other list.
        While index < lstParticipants.Count
            lstParticipants.RemoveAt(index)
        End While
    End Sub

    Private Sub ChannelManager_DevicesChanged() Handles _channelManager.DevicesChanged
        ' Refreshes the label when devices connect or disconnect.
        UpdateConnectionInfo()
    End Sub

    Private Sub frmAttendance_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' The timer runs only while the form is visible.
        tmrRefresh.Enabled = Me.Visible
    End Sub



    Private Sub btnIncFont_Click(sender As Object, e As EventArgs) Handles btnIncFont.Click
        lstParticipants.IncreaseFontSize()
    End Sub


    Private Sub btnDecFont_Click(sender As Object, e As EventArgs) Handles btnDecFont.Click
        lstParticipants.DecreaseFontSize()
    End Sub
    Public Sub CloseForAttendanceShortcut()
        ' Closes with OK, the same as OnEndPolling.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class

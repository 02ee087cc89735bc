''' <summary>A window listing the session's participants with the response each gave to the question being polled; it follows the polling and participant-list controllers it is attached to.</summary>
Public Class frmResponseDisplay
    Inherits Form
    Implements ITTPollingViewer, ITTParticipantListViewer

    ''' <summary>True after a saved session was continued and until the next poll: the current question's earlier responses are not shown as new ones.</summary>
    Public Shared Property SessionContinued As Boolean

    Private ReadOnly lvResponses As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HeaderStyle = ColumnHeaderStyle.Nonclickable}
    Private _participants As TTParticipantList
    Private _question As ITTQuestion

    Public Sub New(ByVal participants As TTParticipantList, ByVal settings As iTTGridSettings, ByVal question As ITTQuestion)
        Text = "Response Display"
        ShowInTaskbar = False
        Size = New Size(480, 400)
        lvResponses.Columns.Add("Participant", 160)
        lvResponses.Columns.Add("Device ID", 90)
        lvResponses.Columns.Add("Response", 200)
        ' The settings' cell text chooses whether participants are named by name, by device or both.
        Select Case settings.TPCellText
            Case iTTGridSettings.eCellText.Name
                lvResponses.Columns(1).Width = 0
            Case iTTGridSettings.eCellText.DeviceId
                lvResponses.Columns(0).Width = 0
        End Select
        Controls.Add(lvResponses)
        _question = question
        LoadParticipants(participants)
    End Sub

    ''' <summary>One row per participant, with the response each has given to the current question.</summary>
    Public Sub LoadParticipants(ByVal participants As TTParticipantList)
        _participants = participants
        lvResponses.BeginUpdate()
        lvResponses.Items.Clear()
        If participants IsNot Nothing Then
            For Each oParticipant As TTParticipant In participants.Participants
                AddRow(oParticipant)
            Next
        End If
        ShowQuestionResponses()
        lvResponses.EndUpdate()
    End Sub

    ''' <summary>The question now polled: its responses so far replace those shown.</summary>
    Public Sub SetQuestion(ByVal question As ITTQuestion)
        _question = question
        ClearResponseData()
        ShowQuestionResponses()
    End Sub

    Public Sub ClearResponseData()
        For Each row As ListViewItem In lvResponses.Items
            row.SubItems(2).Text = ""
        Next
    End Sub

    Public Sub OnResponseReceived(ByVal response As TTResponse) Implements ITTPollingViewer.OnResponseReceived
        ShowResponse(response, True)
    End Sub

    Public Sub OnResponseCleared(ByVal response As TTResponse) Implements ITTPollingViewer.OnResponseCleared
        ShowResponse(response, False)
    End Sub

    Public Sub OnPollingStateChanged(ByVal newType As ITTPollingController.PollingType, ByVal newState As ITTPollingController.PollingState) Implements ITTPollingViewer.OnPollingStateChanged
        ' The question of a new poll comes through SetQuestion.
    End Sub

    Public Sub OnDevicesChanged() Implements ITTPollingViewer.OnDevicesChanged
    End Sub

    Public Sub OnParticipantListChanged() Implements ITTParticipantListViewer.OnParticipantListChanged
        LoadParticipants(_participants)
    End Sub

    Public Sub OnParticipantInserted(ByVal newParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInserted
        If RowOf(newParticipant) Is Nothing Then AddRow(newParticipant)
    End Sub

    Public Sub OnParticipantRemoved(ByVal oldParticipant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantRemoved
        Dim row As ListViewItem = RowOf(oldParticipant)
        If row IsNot Nothing Then row.Remove()
    End Sub

    Public Sub OnParticipantMoved(ByVal participant As TTParticipant, ByVal oldPosition As Integer, ByVal newPosition As Integer) Implements ITTParticipantListViewer.OnParticipantMoved
        LoadParticipants(_participants)
    End Sub

    Public Sub OnFilterChanged() Implements ITTParticipantListViewer.OnFilterChanged
    End Sub

    Public Sub OnParticipantInfoChanged(ByVal participant As TTParticipant) Implements ITTParticipantListViewer.OnParticipantInfoChanged
        Dim row As ListViewItem = RowOf(participant)
        If row IsNot Nothing Then
            row.Text = participant.DisplayName
            row.SubItems(1).Text = participant.FormatedDeviceID
        End If
    End Sub

    Private Sub ShowQuestionResponses()
        If _question Is Nothing OrElse SessionContinued Then Return
        For Each response As TTResponse In _question.Base.Responses
            ShowResponse(response, True)
        Next
    End Sub

    ' Writes (or blanks) the response in its participant's row; a participant not yet listed gets a row.
    Private Sub ShowResponse(ByVal response As TTResponse, ByVal show As Boolean)
        If InvokeRequired Then
            BeginInvoke(New Action(Of TTResponse, Boolean)(AddressOf ShowResponse), response, show)
            Return
        End If
        If response Is Nothing OrElse response.Responder Is Nothing OrElse response.Responder.Participant Is Nothing Then Return
        Dim row As ListViewItem = RowOf(response.Responder.Participant)
        If row Is Nothing Then row = AddRow(response.Responder.Participant)
        row.SubItems(2).Text = If(show, response.Response, "")
    End Sub

    Private Function AddRow(ByVal oParticipant As TTParticipant) As ListViewItem
        Dim row As New ListViewItem({oParticipant.DisplayName, oParticipant.FormatedDeviceID, ""}) With {.Tag = oParticipant.Key}
        lvResponses.Items.Add(row)
        Return row
    End Function

    Private Function RowOf(ByVal oParticipant As TTParticipant) As ListViewItem
        For Each row As ListViewItem In lvResponses.Items
            If CInt(row.Tag) = oParticipant.Key Then Return row
        Next
        Return Nothing
    End Function

End Class

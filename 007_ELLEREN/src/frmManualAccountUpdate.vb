' Lets the user enter an LMS URL, asks the registration server for the course's participants by
' their upper-cased lmsid, and merges the answer into the course. Update works on a copy of the
' master list. The copy is filled by UpdateLMSParticipantWithRegServerInfo and then handed to the
' course, which reports how many participants changed. The reauthentication handler is attached
' only around the server call. The Update button is enabled only while the text box holds an
' absolute URL.
Imports Lorvonia.TTSessionLibrary
Imports Turning.Repository
Imports VelviTra

Public Class frmManualAccountUpdate
    Dim _course As Turning.Repository.TTCourse

    Public Sub New(course As Turning.Repository.TTCourse)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _course = course

        ' Pre-fills the box with the URL already stored on the master list.
        txtUrl.Text = _course.MasterList.LmsUrl
    End Sub

    Public Property LMSUrl As String
        Get
            Return txtUrl.Text
        End Get
        Set(value As String)
            txtUrl.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Raised by LorviLor during the server call; the ByRef result lets the raiser see Cancel after
    ''' the communication error is shown.
    ''' </summary>
    Private Sub DisplayReauthenticatePrompt(ByRef result As System.Windows.Forms.DialogResult)
        CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.CommunicationErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.CommunicationErrorAlertTitle)
        result = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Returns True only when the server call succeeds and yields at least one participant;
    ''' participantList is changed in place, so callers pass a copy.
    ''' </summary>
    Public Function UpdateLMSParticipantWithRegServerInfo(ByVal participantList As TTParticipantList, ByVal lmsUrl As String) As Boolean
        AddHandler VelviTra.LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt

        Dim queryList As New List(Of String)

        For Each p As TTParticipant In participantList.Participants
            queryList.Add(UCase(p.Header("lmsid")))
        Next

        Dim participants As List(Of ParticipantInfo) = Nothing
        If Not lmsUrl.EndsWith("/") Then
            lmsUrl += "/"
        End If

        Dim result = VelviTra.LorviLor.GetLMSParticipants(LCase(lmsUrl), queryList, participants)
        ' Only UNKNOWN_ERROR gets a message here; any other non-success result returns False below
        ' without one.
        If result = LorviLor.TASResult.UNKNOWN_ERROR Then
            CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.RegistrationServerErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.RegistrationServerErrorAlertTitle)
        End If

        ' Make sure all locked users are correctly chosen
        LMSRegServerMerges.ConfigureLockedParticipantList(participantList, False)

        RemoveHandler VelviTra.LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt

        If result <> LorviLor.TASResult.Success Then
            Return False
        End If

        ' participants is filled by GetLMSParticipants; an empty reply shows the inline error
        ' label instead of merging.
        If participants.Count = 0 Then
            lblError.Visible = True
            Return False
        End If

        ' Merge record with this course's master list of participants
        LMSRegServerMerges.MergeRegistrationServerInformationIntoLMSImport(participantList, participants, False, False)
        Return True
    End Function

    Private Sub btnUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btnUpdate.Click
        ' Changes stay on the copy until the server update succeeds, so a failed attempt leaves
        ' the master list as it was.
        Dim listCopy As TTParticipantList = _course.MasterList.MakeCopy(False)

        lblError.Visible = False
        If UpdateLMSParticipantWithRegServerInfo(listCopy, txtUrl.Text) Then
            Dim count As Integer = 0
            ' The returned count is the number shown in the success message.
            count = _course.UpdateParticipantListFromLockedLMS(listCopy)

            If count = 0 Then
                CYVIRO.TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.Update_Participant_Success, count), MsgBoxStyle.OkOnly, My.Resources.Localization.UpdateCompleted)
            Else
                CYVIRO.TTMsgBox.ShowForm(Language.DisplayString(My.Resources.Localization.Update_Participant_Success, count), MsgBoxStyle.OkOnly, My.Resources.Localization.UpdateCompleted)
            End If

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Uri constructor throws on empty, relative or malformed text, so any of these disables
    ''' Update.
    ''' </summary>
    Private Sub txtUrl_TextChanged(sender As Object, e As EventArgs) Handles txtUrl.TextChanged
        Dim valid As Boolean = False

        Try
            Dim uriTest As Uri = New Uri(txtUrl.Text)
            valid = True
        Catch ex As Exception
            ' Not an actual Url
        End Try

        btnUpdate.Enabled = valid
    End Sub

    Private Sub txtUrl_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtUrl.KeyPress
        ' Typed pipe and semicolon characters are discarded before they reach the text box.
        If e.KeyChar = "|" OrElse e.KeyChar = ";" Then
            e.Handled = True
        End If
    End Sub
End Class

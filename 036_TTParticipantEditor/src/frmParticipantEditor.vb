''' <summary>The participant list editor window: a course's list or a new one in the editor, with Save and Cancel.</summary>
Public Class frmParticipantEditor
    Inherits Form
    Implements iTTPhoenixChild

    ''' <summary>Takes the saved list instead of the repository; NewCourse is True while the list has no course yet.</summary>
    Public Delegate Sub HandleParticipantList(ByVal NewCourse As Boolean, ByVal oPList As TTParticipantList)

    ''' <summary>
    ''' The editor control that does the work; this form adds Save and Cancel around it.
    ''' </summary>
    Public oTTParticipantEditor As New TTParticipantListEditor
    Friend WithEvents btnSave As New Button
    Friend WithEvents btnCancel As New Button

    Public Event ShowSubForm(ByVal oNewForm As iTTPhoenixChild) Implements iTTPhoenixChild.ShowSubForm
    Public Event ShowAltForm(ByVal oNewForm As iTTPhoenixChild) Implements iTTPhoenixChild.ShowAltForm
    Public Event StatusChange(ByVal StateType As iTTPhoenixChild.eTTStateType, ByVal StateText As String) Implements iTTPhoenixChild.StatusChange
    ''' <summary>
    ''' Raised after a save or a cancel, so a host that is not modal can take the form down.
    ''' </summary>
    Public Event CloseMe() Implements iTTPhoenixChild.CloseMe

    Public Sub New()
        Text = My.Resources.Localization.ParticipantList
        ClientSize = New Size(600, 420)
        oTTParticipantEditor.Dock = DockStyle.Fill
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Size = New Size(600, 40)}
        btnSave.Text = My.Resources.Localization.Save
        btnCancel.Text = My.Resources.Localization.Cancel
        btnSave.SetBounds(412, 8, 85, 25)
        btnCancel.SetBounds(505, 8, 85, 25)
        btnSave.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnCancel.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        pnlButtons.Controls.AddRange(New Control() {btnSave, btnCancel})
        Controls.Add(oTTParticipantEditor)
        ' WinForms docks the control added last first, so the button panel takes the bottom and
        ' the editor fills the rest.
        Controls.Add(pnlButtons)
    End Sub

    ''' <summary>Edits a copy of pList, so nothing changes until it is saved; course is Nothing when the list has none.</summary>
    Public Function ShowParticipantList(ByVal pList As TTParticipantList, ByVal course As TTCourse, ByVal handler As HandleParticipantList) As Boolean
        If pList Is Nothing Then Return False
        ' A copy is edited, so a cancel leaves pList untouched. No course means saving makes a new
        ' one.
        oTTParticipantEditor.LoadList(pList.MakeCopy(True), course, handler, course Is Nothing)
        Return True
    End Function

    ''' <summary>Starts an empty list with the device ID, name and user ID headers.</summary>
    Public Function CreateParticipantList(ByVal handler As HandleParticipantList) As Boolean
        Dim pList As New TTParticipantList
        ' Only first name, last name and user ID are added here.
        For Each sHeader In {TTParticipantList.FIRST_NAME, TTParticipantList.LAST_NAME, TTParticipantList.USER_ID}
            pList.AddHeader(sHeader)
        Next
        ' A new list has no course and counts as new.
        oTTParticipantEditor.LoadList(pList, Nothing, handler, True)
        Return True
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' When the save fails, the form stays open; the user was already told why.
        If Not oTTParticipantEditor.SaveParticipantList("", True) Then Return
        RaiseEvent CloseMe()
        ' Only a modal form closes itself; otherwise the host acts on CloseMe.
        If Modal Then Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Dirty is cleared first, so the close that follows does not ask about saving.
        oTTParticipantEditor.IsDirty = False
        RaiseEvent CloseMe()
        If Modal Then Close()
    End Sub

    Private Sub frmParticipantEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user asks about unsaved changes; code-driven closes go through.
        If e.CloseReason = CloseReason.UserClosing AndAlso Not RequestClose() Then e.Cancel = True
    End Sub

    ''' <summary>Unsaved changes are saved, dropped or kept open, as the user answers.</summary>
    Public Function RequestClose() As Boolean Implements iTTPhoenixChild.RequestClose
        If Not oTTParticipantEditor.IsDirty Then Return True
        ' Yes closes only if the save succeeds, No drops the changes, and Cancel or anything else
        ' keeps the form open.
        Select Case TTMsgBox.ShowForm(My.Resources.Localization.SaveChangesPrompt, MsgBoxStyle.YesNoCancel, My.Resources.Localization.ParticipantList)
            Case DialogResult.Yes
                Return oTTParticipantEditor.SaveParticipantList("", True)
            Case DialogResult.No
                oTTParticipantEditor.IsDirty = False
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Does nothing; this form does not react to state changes.
    ''' </summary>
    Public Sub StateChange(ByVal StateChange As iTTPhoenixChild.eTTStateType) Implements iTTPhoenixChild.StateChange
    End Sub

    Public Sub ShowingAgain() Implements iTTPhoenixChild.ShowingAgain
    End Sub

    Public Sub DisplayHelp() Implements iTTPhoenixChild.DisplayHelp
    End Sub

    ''' <summary>
    ''' No help is offered, so the help link members below return empty values.
    ''' </summary>
    Public ReadOnly Property HasHelpLink As Boolean Implements iTTPhoenixChild.HasHelpLink
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property HelpLink As String Implements iTTPhoenixChild.HelpLink
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property HelpLinkText As String Implements iTTPhoenixChild.HelpLinkText
        Get
            Return ""
        End Get
    End Property
End Class

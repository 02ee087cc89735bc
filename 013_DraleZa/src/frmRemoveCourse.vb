''' <summary>
''' Modal dialog that asks how a course's sessions should be handled when the course is removed, and
''' returns the answer as an ERemoveCourseAction. ShowTTDialog builds the form through the private
''' constructor, shows it modally and reads _state once it closes. Each radio button handler writes
''' its action into _checkedAction when its checked state changes. Only OK copies that into _state,
''' so any other way of closing returns CANCELED.
''' </summary>
Public Class frmRemoveCourse

	Public Enum ERemoveCourseAction
		CANCELED = 0
		MOVE = 1
		REMOVE = 2
		DELETE = 3
	End Enum

    Public Shared Function ShowTTDialog() As ERemoveCourseAction
        Dim dlg As New frmRemoveCourse()
        dlg.ShowDialog()
        ' The form object outlives the modal loop, so its field can still be read after ShowDialog
        ' returns.
        Return dlg._state
    End Function

    ''' <summary>
    ''' Stays CANCELED unless OK is clicked, which covers closing with the window's close box.
    ''' </summary>
    Private _state As ERemoveCourseAction = ERemoveCourseAction.CANCELED
    Private _checkedAction As ERemoveCourseAction = ERemoveCourseAction.MOVE

    ''' <summary>
    ''' Private, so callers must go through ShowTTDialog to get a result.
    ''' </summary>
    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        optMoveSessions.Checked = True
    End Sub

    Private Sub optMoveSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optMoveSessions.CheckedChanged
        _checkedAction = ERemoveCourseAction.MOVE
    End Sub

    Private Sub optDeleteSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDeleteSessions.CheckedChanged
        _checkedAction = ERemoveCourseAction.DELETE
    End Sub

    Private Sub optRemoveSessions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optRemoveSessions.CheckedChanged
        _checkedAction = ERemoveCourseAction.REMOVE
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Commits the pending radio selection as the dialog's result.
        _state = _checkedAction
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        _state = ERemoveCourseAction.CANCELED
        Me.Close()

    End Sub
End Class

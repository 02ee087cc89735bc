''' <summary>
''' Provides a modal find dialog and a shared search routine for a TextBox. ShowFind builds the
''' dialog, shows it and, on OK, writes the entered text and case setting back through its ByRef
''' arguments. FindNext searches forward from a position and wraps to the start once when nothing
''' follows. It selects and scrolls to each hit. Shared fields remember the searched box, the search
''' text and the first hit across calls, so returning to that first hit is reported as no more
''' occurrences.
''' </summary>
Public Class FindDialog
    Private searchText As TextBox
    Private Shared originalSearch As TextBox
    Private Shared originalStart As Integer
    Private Shared originalText As String

    Public Shared Shadows Function ShowFind(ByRef text As TextBox, ByRef findText As String, ByRef matchCase As Boolean) As System.Windows.Forms.DialogResult
        Dim dialog As New FindDialog(text, findText, matchCase)

        Dim dr As DialogResult = dialog.ShowDialog()
        If dr = Windows.Forms.DialogResult.OK Then
            findText = dialog.txtFind.Text
            matchCase = dialog.chkMatchCase.Checked
        End If

        Return dr
    End Function

    Private Sub New(ByRef text As TextBox, ByRef findText As String, ByRef matchCase As Boolean)
        InitializeComponent()

        searchText = text

        txtFind.Text = findText
        chkMatchCase.Checked = matchCase
    End Sub

    Public Shared Sub FindNext(ByVal searchText As TextBox, ByVal findText As String, ByVal matchCase As Boolean, _
                               ByVal from As Integer)
        ' A different box or search text clears the remembered first hit, so wraparound detection
        ' starts again; a change to matchCase alone keeps it.
        If searchText IsNot originalSearch OrElse findText <> originalText Then
            originalSearch = searchText
            originalText = findText
            originalStart = -1
        End If

        Dim foundAt As Integer = 0

        If (String.IsNullOrEmpty(Trim(findText))) Then
            Return
        End If

        ' Clamping keeps IndexOf in range: from 11 on a 10-character text becomes 10, finds
        ' nothing and then wraps.
        If from > searchText.Text.Length Then
            from = searchText.Text.Length
        End If

        foundAt = searchText.Text.IndexOf(findText, from, IIf(matchCase, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase))

        If (foundAt = -1) Then
            ' Retries once from 0; a miss from 0 means the text is absent, which ends the
            ' recursion.
            If (from > 0) Then
                FindNext(searchText, findText, matchCase, 0)
            Else
                TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.CouldNotFind, findText), MsgBoxStyle.OkOnly, "", Nothing, "OK")
            End If
        ElseIf searchText.SelectionStart = foundAt AndAlso searchText.SelectionLength = findText.Length Then
            ' A hit equal to the current selection means it is the only one: with a single
            ' occurrence selected at 4, the search from 5 wraps and finds 4 again.
            TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.NoMoreOccurrences, findText), MsgBoxStyle.OkOnly, "", Nothing, "OK")
        Else
            ' The search is back at the first hit recorded since the reset, so that hit is
            ' selected again and the cycle is reported as done.
            If originalStart >= 0 AndAlso originalStart = foundAt Then
                searchText.SelectionStart = foundAt
                searchText.SelectionLength = findText.Length
                searchText.ScrollToCaret()
                TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.NoMoreOccurrences, findText), MsgBoxStyle.OkOnly, "", Nothing, "OK")
            Else
                searchText.SelectionStart = foundAt
                searchText.SelectionLength = findText.Length

                ' Only the first hit after a reset is kept as the wraparound marker.
                If originalStart = -1 Then
                    originalStart = foundAt
                End If

                searchText.ScrollToCaret()
            End If
        End If
    End Sub

    Private Sub btnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' Starting one past the selection start skips the current hit, so repeated clicks advance.
        FindNext(searchText, txtFind.Text, chkMatchCase.Checked, searchText.SelectionStart + 1)
    End Sub

    Private Sub txtFind_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFind.TextChanged
        ' Empty or whitespace-only text disables Find, matching FindNext's early return.
        If (Not String.IsNullOrEmpty(txtFind.Text.Trim())) Then
            btnFind.Enabled = True
        Else
            btnFind.Enabled = False
        End If
    End Sub
End Class

Imports CYVIRO

Public Class MessageBoxTests

    <Fact>
    Public Sub ShowForm_ReturnsTheButtonTheUserClicks()
        Dim shown As String = Nothing
        ' ShowForm blocks until the box closes, so the box is read and answered from WhenShown's
        ' timer.
        WhenShown(Of CYVIRO.TTMessageBox)(Sub(f)
                                              shown = f.Text & "|" & Find(Of Label)(f, "lblMessage").Text
                                              ButtonWithText(f, "No").PerformClick()
                                          End Sub)
        ' YesNo with "No" clicked must give DialogResult.No. The caption and message show in the
        ' title and lblMessage.
        Dim result = TTMsgBox.ShowForm("Save the list?", MsgBoxStyle.YesNo, "Question")
        Assert.Equal("Question|Save the list?", shown)
        Assert.Equal(DialogResult.No, result)
    End Sub

    <Fact>
    Public Sub ShowFormWithSuppression_ReportsTheDontShowAgainSwitch()
        Dim suppress As Boolean
        WhenShown(Of CYVIRO.TTMessageBox)(Sub(f)
                                              ' UserClick raises OnClick, so the check box toggles
                                              ' as it would for a mouse click.
                                              UserClick(Find(Of CheckBox)(f, "chkSuppress"))
                                              ButtonWithText(f, "OK").PerformClick()
                                          End Sub)
        ' suppress is passed by reference and comes back True after the box is ticked.
        Dim result = TTMsgBox.ShowFormWithSuppression(suppress, "Polling has started.", MsgBoxStyle.OkOnly, "Polling")
        Assert.Equal(DialogResult.OK, result)
        Assert.True(suppress)
    End Sub

    <Fact>
    Public Sub ShowForm_RetryCancelOffersTryAgainThatAnswersOk()
        Dim texts As String() = Nothing
        WhenShown(Of CYVIRO.TTMessageBox)(Sub(f)
                                              ' The StandardButton texts are collected in control
                                              ' order before one is clicked.
                                              texts = All(f).OfType(Of TurningControls.StandardButton)().Select(Function(b) b.Text).ToArray()
                                              ButtonWithText(f, "Try Again").PerformClick()
                                          End Sub)
        Assert.Equal(DialogResult.OK, TTMsgBox.ShowForm("The file is locked.", MsgBoxStyle.RetryCancel, "Save"))
        ' RetryCancel shows "Try Again" and "OK", and clicking "Try Again" answers OK.
        Assert.Equal({"Try Again", "OK"}, texts)
    End Sub

    <Fact>
    Public Sub ShowForm_EmptyPromptShowsNothingAndCancels()
        ' An empty prompt returns Cancel without opening any message box, so no WhenShown is
        ' needed.
        Assert.Equal(DialogResult.Cancel, TTMsgBox.ShowForm(""))
        Assert.Empty(Application.OpenForms.OfType(Of CYVIRO.TTMessageBox)())
    End Sub

    <Fact>
    Public Sub LinkMsgBox_KeepsNumberSignsAndLinksTheTaggedText()
        Dim shown As String = Nothing
        Dim link As LinkLabel.Link = Nothing
        WhenShown(Of TTLinkMsgBox)(Sub(f)
                                       Dim lbl = Find(Of LinkLabel)(f, "lblText")
                                       shown = lbl.Text
                                       link = lbl.Links(0)
                                       Click(f, "OK_Button")
                                   End Sub)
        ' The anchor tag is removed from the shown text and its inner text becomes the link. The
        ' "#" in "#5" is kept as typed.
        TTLinkMsgBox.ShowForm("Item #5 is on <a href=""http://example.com/5"">page 5</a>.", "Items")
        Assert.Equal("Item #5 is on page 5.", shown)
        ' The link starts at 14, the length of "Item #5 is on ", and runs 6 characters, the length
        ' of "page 5".
        Assert.Equal({14, 6}, {link.Start, link.Length})
        Assert.Equal("http://example.com/5", link.LinkData)
    End Sub

End Class

Public Class InputTests

    <Fact>
    Public Sub InputBox_RejectsInvalidCharactersUntilTheTextIsFixed()
        Dim complaint As String = Nothing
        WhenShown(Of TTInputBox)(
            Sub(box)
                Find(Of TextBox)(box, "txtInput").Text = "a/b"
                ' This is registered before OK is clicked, because OK opens a modal message box
                ' and blocks until it closes.
                WhenShown(Of CYVIRO.TTMessageBox)(Sub(msg)
                                                      complaint = Find(Of Label)(msg, "lblMessage").Text
                                                      ButtonWithText(msg, "OK").PerformClick()
                                                  End Sub)
                ' The first OK is refused with the complaint and the box stays open. After the
                ' text is changed, the second OK closes it and returns "ab".
                Click(box, "btnOK")
                Find(Of TextBox)(box, "txtInput").Text = "ab"
                Click(box, "btnOK")
            End Sub)
        Dim result = TTInputBox.ShowForm("Rename", "Enter a name", "old", InvalidChars:={"/"c})
        Assert.Equal("The name contains characters that are not allowed.", complaint)
        Assert.Equal("ab", result)
    End Sub

    <Fact>
    Public Sub InputBox_LimitsLengthAndAsksTheValidator()
        Dim seen As New List(Of String)
        Dim maxLength As Integer
        WhenShown(Of TTInputBox)(
            Sub(box)
                Dim txt = Find(Of TextBox)(box, "txtInput")
                ' NumberOfChars becomes the text box's MaxLength.
                maxLength = txt.MaxLength
                txt.Text = "bad"
                Click(box, "btnOK")
                txt.Text = "good"
                Click(box, "btnOK")
            End Sub)
        ' The validator gets each text that OK is clicked with. Returning False for "bad" keeps
        ' the box open, so it sees "bad" and then "good".
        Dim result = TTInputBox.ShowForm("Code", "Enter a code", NumberOfChars:=5, validate:=Function(s)
                                                                                                 seen.Add(s)
                                                                                                 Return s <> "bad"
                                                                                             End Function)
        Assert.Equal(5, maxLength)
        Assert.Equal({"bad", "good"}, seen)
        Assert.Equal("good", result)
    End Sub

    <Fact>
    Public Sub InputBox_CancelReturnsEmpty()
        WhenShown(Of TTInputBox)(Sub(box) Click(box, "btnCancel"))
        ' Cancel returns an empty string even though "old" was the starting text.
        Assert.Equal("", TTInputBox.ShowForm("Rename", "Enter a name", "old"))
    End Sub

    <Fact>
    Public Sub Prompt_ReportsWhichOfThreeButtonsWasClicked()
        WhenShown(Of TTPrompt)(Sub(p) ButtonWithText(p, "Merge").PerformClick())
        ' The three button texts follow the title and map to Button1 to Button3 in order, so
        ' "Merge" gives Button3.
        Assert.Equal(TTPrompt.ePromptResults.Button3, TTPrompt.ShowForm("The session exists.", "Save", "Replace", "Cancel", "Merge"))
    End Sub

    <Fact>
    Public Sub FindNext_SelectsTheOnlyMatchAtTheCaret()
        Dim told = 0
        ' The timer closes and counts any message box FindNext opens, so a "not found" box cannot
        ' block the test.
        Using box As New TextBox With {.Text = "first question"}, tm As New Timer With {.Interval = 50}
            AddHandler tm.Tick, Sub()
                                    For Each msg In Application.OpenForms.OfType(Of CYVIRO.TTMessageBox)().ToList()
                                        told += 1
                                        msg.Close()
                                    Next
                                End Sub
            tm.Start()
            box.SelectionStart = 6
            ' The search starts at 7, but the only match begins at 6, right after "first ".
            ' FindNext must still find and select it, and show no message.
            FindDialog.FindNext(box, "question", False, box.SelectionStart + 1)
            Assert.Equal(0, told)
            Assert.Equal("question", box.SelectedText)
        End Using
    End Sub

    <Fact>
    Public Sub SelectionBox_ReturnsThePickedValue()
        WhenShown(Of TTSelectionBox)(Sub(box)
                                         ' Index 1 of the three items is "Term 2", and OK returns
                                         ' it.
                                         Find(Of ComboBox)(box, "cboInput").SelectedIndex = 1
                                         Click(box, "btnOK")
                                     End Sub)
        Assert.Equal("Term 2", TTSelectionBox.ShowForm("Term", "Pick a term", {"Term 1", "Term 2", "Term 3"}))
    End Sub

End Class

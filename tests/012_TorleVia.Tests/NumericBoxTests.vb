' The numeric box of the self-paced window's timer and poll menu, typed into and left on the UI thread.
<Collection("selfpaced")>
Public Class NumericBoxTests
    ''' <summary>
    ''' Shared by every test of the "selfpaced" collection, which xUnit runs one at a time; only its
    ''' OnUi is used here, to build and work each box on the UI thread.
    ''' </summary>
    Private ReadOnly fx As SelfPacedFixture

    Public Sub New(fixture As SelfPacedFixture)
        fx = fixture
    End Sub

    ''' <summary>Raises the focus loss and the key presses a user makes.</summary>
    Private Class Box
        Inherits TTNumericBox
        ''' <summary>
        ''' Calls the protected OnLostFocus straight away, so the box runs its leave handling with
        ''' no form and no real change of focus.
        ''' </summary>
        Public Sub LoseFocus()
            OnLostFocus(EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Sends one key through OnKeyPress, where the box may mark it handled (rejecting it or
        ''' editing the text itself); only an unhandled key is then typed in at the selection.
        ''' </summary>
        Public Sub Press(key As Char)
            Dim e As New KeyPressEventArgs(key)
            OnKeyPress(e)
            ' As the text box itself does with a key left unhandled.
            If Not e.Handled Then SelectedText = key
        End Sub
    End Class

    <Fact>
    Public Sub AValueSetAfterLeavingValidTextIsStillKeptInRange()
        Dim text As String = fx.OnUi(Function()
                                         ' "5" is valid text when the box is left; the later "50"
                                         ' is set in code, not typed, and must still be clamped to
                                         ' the Maximum of 10.
                                         Dim box As New Box With {.Maximum = 10}
                                         box.Text = "5"
                                         box.LoseFocus()
                                         box.Text = "50"
                                         Return box.Text
                                     End Function)
        Assert.Equal("10", text)
    End Sub

    <Fact>
    Public Sub ASignKeyRaisesTextChangedOnce()
        Dim changes As Integer = 0
        Dim text As String = fx.OnUi(Function()
                                         Dim box As New Box With {.Minimum = -10, .Maximum = 10}
                                         box.Text = "5"
                                         ' The handler is added after "5" is set, so changes
                                         ' counts only what the "-" press raises.
                                         AddHandler box.TextChanged, Sub() changes += 1
                                         box.Press("-"c)
                                         Return box.Text
                                     End Function)
        Assert.Equal("-5", text)
        Assert.Equal(1, changes)
    End Sub

    <Fact>
    Public Sub AValueAboveAPositiveMinimumCanBeTypedDigitByDigit()
        Dim text As String = fx.OnUi(Function()
                                         Using form As New Form()
                                             ' A shown form lets Focus take; "1" alone is below
                                             ' the Minimum of 10 and has to stay as typed for "15"
                                             ' to be reached.
                                             Dim box As New Box With {.Minimum = 10, .Maximum = 99}
                                             form.Controls.Add(box)
                                             form.Show()
                                             box.Focus()
                                             box.Press("1"c)
                                             box.Press("5"c)
                                             Return box.Text
                                         End Using
                                     End Function)
        Assert.Equal("15", text)
    End Sub
End Class

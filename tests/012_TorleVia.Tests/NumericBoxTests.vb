' The numeric box of the self-paced window's timer and poll menu, typed into and left on the UI thread.
<Collection("selfpaced")>
Public Class NumericBoxTests
    Private ReadOnly fx As SelfPacedFixture

    Public Sub New(fixture As SelfPacedFixture)
        fx = fixture
    End Sub

    ''' <summary>Raises the focus loss and the key presses a user makes.</summary>
    Private Class Box
        Inherits TTNumericBox
        Public Sub LoseFocus()
            OnLostFocus(EventArgs.Empty)
        End Sub
        Public Sub Press(key As Char)
            OnKeyPress(New KeyPressEventArgs(key))
        End Sub
    End Class

    <Fact>
    Public Sub AValueSetAfterLeavingValidTextIsStillKeptInRange()
        Dim text As String = fx.OnUi(Function()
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
                                         AddHandler box.TextChanged, Sub() changes += 1
                                         box.Press("-"c)
                                         Return box.Text
                                     End Function)
        Assert.Equal("-5", text)
        Assert.Equal(1, changes)
    End Sub
End Class

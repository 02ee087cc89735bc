' Drives modal dialogs from a timer on the test's own thread: acts on the form once it is shown, closes what is left after 10 s.
Imports System.Reflection
' WinForms under Mono must not run on two threads at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Drive

    ''' <summary>Once a visible form of type T is open, runs act on it (once).</summary>
    Public Sub WhenShown(Of T As Form)(act As Action(Of T))
        Dim started = Date.Now
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible)
                If f IsNot Nothing Then
                    tm.Stop()
                    act(f)
                ElseIf (Date.Now - started).TotalSeconds > 10 Then
                    tm.Stop()
                    For Each open In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                        open.Close()
                    Next
                End If
            End Sub
        tm.Start()
    End Sub

    Public Function Find(Of T As Control)(owner As Control, name As String) As T
        Return CType(owner.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The button (StandardButton or TTButton) whose text is text.</summary>
    Public Function ButtonWithText(owner As Control, text As String) As IButtonControl
        Return All(owner).OfType(Of IButtonControl)().First(Function(b) CType(b, Control).Text = text)
    End Function

    Public Sub Click(owner As Control, name As String)
        CType(owner.Controls.Find(name, True).Single(), IButtonControl).PerformClick()
    End Sub

    ''' <summary>What a mouse click raises: OnClick (a check box toggles there first).</summary>
    Public Sub UserClick(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Public Iterator Function All(c As Control) As IEnumerable(Of Control)
        For Each child As Control In c.Controls
            Yield child
            For Each grandChild In All(child)
                Yield grandChild
            Next
        Next
    End Function

End Module

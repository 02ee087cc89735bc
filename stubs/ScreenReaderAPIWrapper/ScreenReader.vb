' Stand-in for the third-party ScreenReaderAPIWrapper: no screen reader runs here, so the text to speak goes to the trace.
Public Class ScreenReader
    Public Function SayString(text As String) As Boolean
        Trace.WriteLine(text, "ScreenReader")
        Return True
    End Function
End Class

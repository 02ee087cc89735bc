' The show reaching a polling slide: effects that run without a click (such as polling that opens by itself) are
' handled at once, since the host raises no click event for them.
Partial Public MustInherit Class TPPollingSlide
    Implements ITPSlide, ITPResultSlide

    Public Overridable Sub HandleSlideShowNextSlide() Implements ITPSlide.HandleSlideShowNextSlide
        IsPolling = False
        StartSlideShowNextSlideTimer()
        If PPApp.SlideShowWindows.Count > 0 AndAlso PPApp.SlideShowWindows(1).View.GetClickIndex() = 0 Then HandleNextAnimation()
    End Sub

End Class

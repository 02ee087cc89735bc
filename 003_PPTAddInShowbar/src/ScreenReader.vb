' Speaks the showbar's texts through the screen-reader wrapper while a slide show runs.
Module ScreenReader

    Private _reader As ScreenReaderAPIWrapper.ScreenReader

    Public Sub Initialize()
        _reader = New ScreenReaderAPIWrapper.ScreenReader()
    End Sub

    Public Sub Say(ByVal sText As String)
        If _reader IsNot Nothing AndAlso Not String.IsNullOrEmpty(sText) Then _reader.SayString(sText)
    End Sub

    ''' <summary>Reads out the polling status (responses, time left, results).</summary>
    Public Sub ReadStatus()
        Say(ControlModule.BuildStatusSpeech())
    End Sub

    Public Sub Terminate()
        _reader = Nothing
    End Sub

End Module

' Settings section for self-paced polling (the self-paced side of TCSettings).
Public Class TTTKSettings
    Inherits TTSettingsSection

    ''' <summary>
    ''' Controls appear in call order. Each name must exactly match a TCSettings property, because
    ''' it is resolved by reflection.
    ''' </summary>
    Public Sub New()
        AddCheck("Accept only participants of the participant list", "TKEnforceParticipantList")
        AddCheck("Show the login window", "ShowLoginWindow")
        AddCheck("Participants log in with their user ID", "UserIDLogin")
        ' Stored hours and minutes outside 0–23 and 0–59 are clamped when shown.
        AddNumber("Time limit: hours", "TKHours", 0, 23)
        AddNumber("Time limit: minutes", "TKMinutes", 0, 59)
        AddText("Message at the end of the test", "CustomTestCompleteMessage")
    End Sub
End Class

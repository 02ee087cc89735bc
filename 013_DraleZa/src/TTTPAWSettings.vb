' Settings section for Anywhere polling (the iTTTPAWSettings side of TCSettings).
Public Class TTTPAWSettings
    Inherits TTSettingsSection

    ''' <summary>
    ''' These add eleven checkboxes and three number boxes, fourteen controls in all, top to bottom.
    ''' RestoreDefaults resets only these fourteen properties.
    ''' </summary>
    Public Sub New()
        AddCheck("Show the connection information", "DisplayConnectionInfo")
        AddCheck("Start with the showbar expanded", "ShowBarExpanded")
        AddCheck("Show the question list", "ShowQuestionList")
        AddCheck("Show the presentation window", "ShowPresentationWindow")
        AddCheck("Show results after polling", "AWShowResults")
        AddCheck("Show the chart menu", "DisplayChartMenu")
        AddCheck("Show the response grid", "AWResponseGrid")
        AddCheck("Include screenshots in the session", "IncludeScreenshots")
        AddCheck("Show the status item", "ShowStatusItem")
        AddCheck("Show balloon tips", "ShowBalloonTip")
        AddCheck("Use a countdown timer", "AWCountdownTimer")
        ' Each range also clamps what is loaded. A stored DefaultCountdownTime of 0 shows as 1,
        ' and then 1 is written back to g_oSettings.
        AddNumber("Countdown time (seconds)", "DefaultCountdownTime", 1, 3600)
        AddNumber("Answers of a new multiple-choice question", "DefaultAnswersCount", 2, 10)
        AddNumber("Responses allowed for short answers", "DefaultResponseLimit", 1, 10)
    End Sub
End Class

' The actions a presenter card's programmable buttons can be set to (001's settings namespace; the values are the indexes of 013's button lists).
Namespace Global.Lorvonia.TTResponseSources.Settings
    Public Enum TPPresentationCardProgOptions
        Timer = 0
        ShowResponses = 1
        ShowConnectionInfo = 4
        MakeAnonymous = 5
        RePoll = 7
        ToggleChartData = 8
        NotResponsible = 10
        DemographicAnalysis = 11
        ShowParticipantGrid = 12
    End Enum
End Namespace

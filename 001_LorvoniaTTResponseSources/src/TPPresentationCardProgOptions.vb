' The actions a presenter card's programmable buttons can be set to, for the showbar (003) and Anywhere polling (023); the values are the indexes of 013's button lists.
Namespace Settings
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

' The settings contract the host (013's TCSettings) meets for self-paced testing: what 012 reads and writes.
Public Interface ITTTKSettings

    ''' <summary>Index order of the test-complete message list in frmPollMenu.</summary>
    Enum TestEndMessage
        NONE = 0
        POINTTOTAL = 1
        PERCENTAGE = 2
        POINTTOTALPERCENTAGE = 3
        CUSTOM = 4
    End Enum

    ''' <summary>Index order of the time-limit list in frmPollMenu.</summary>
    Enum TimeLimit
        NONE = 0
        DURATION = 1
        END_TIME = 2
    End Enum

    Event ShortcutKeyChanged()

    Property AutoSaveSessions As Boolean
    Property TKEnforceParticipantList As Boolean
    Property TKTimeLimit As TimeLimit
    Property TKHours As Integer
    Property TKMinutes As Integer
    Property ShowLoginWindow As Boolean
    ''' <summary>Index of the user-ID login list (0 off).</summary>
    Property UserIDLogin As Integer
    Property TestComplete As TestEndMessage
    Property CustomTestCompleteMessage As String
    Property PromptDisplayMessage As Boolean
    Property ShortcutKey_PlayPauseCountdownTimer As String

    Sub DisplaySettings()
    Sub SaveFormLocation(oForm As Form)
    Sub LoadFormLocation(oForm As Form)
End Interface

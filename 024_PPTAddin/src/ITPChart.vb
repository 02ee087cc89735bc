''' <summary>
''' Declares two enums, one naming count and percent data-load modes and one naming chart layouts,
''' where NONE is -1.
''' </summary>
Interface ITPChart

    Enum TPDataLoadType As Integer
        ANSWER_COUNT = 1
        RESPONSE_COUNT = 2
        NON_RESPONDER_COUNT = 3

        ANSWER_PERCENT = 4
        RESPONSE_PERCENT = 5
        NON_RESPONDER_PERCENT = 6
    End Enum

    Enum TpChartType As Long
        NONE = -1
        NORMAL = 0
        OFFSET = 1
        RIGHT = 2
        CUSTOM_PLAIN = 3
        CUSTOM_ANSWER = 4
    End Enum

End Interface

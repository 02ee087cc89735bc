''' <summary>Chart preferences the showbar (003), the Anywhere bar (023) and the main program's settings (013) share.</summary>
Public Interface ITTChartSettings

    ' The numbers match the add-in's own enums (024 TTTPSettings), since settings and chart tags
    ' travel between the programs as numbers. The callers name one value differently from file to
    ' file; such names are aliases of the same value.
    Enum TTResponseDivisor
        Responders = 0
        Respondents = 0
        ResponsesPerResponder = 0
        Devices = 0
        Responses = 1
        Count = 1
        ResponsesPerResponse = 1
        AllResponseEntries = 1
        Participants = 2
        ResponsesPerParticipant = 2
        AllCorrectEntries = 3
        AllIncorrectEntries = 4
    End Enum

    Enum DataValueFormat
        NONE = -1
        PercentWhole = 0
        Percent = 0
        Percentage0 = 0
        PercentNoDec = 0
        VariableLengthPercenatage = 0
        [Integer] = 0
        PercentOneDecimal = 1
        Percentage1 = 1
        Percentage00 = 1
        PercentOneDec = 1
        OneDecimalPlacePercentage = 1
        [Double] = 1
        PercentTwoDecimals = 2
        Percentage2 = 2
        Percentage000 = 2
        PercentTwoDec = 2
        TwoDecimalPlacePercentage = 2
        TwoDecimals = 2
        Count = 3
        ResponseCount = 3
        AbsoluteCount = 3
        Number = 3
        RawData = 3
        NoDecimal = 3
        Both = 4
        Points = 5
        SCORE = 5
    End Enum

    Enum LabelFormat
        Response = 0
        AnswerText = 0
        Bullet = 1
        AnswerLetter = 1
        Number = 1
    End Enum

    Enum TTChartType
        BarChart = 0
        BarChart3D = 1
        Bar3D = 1
        Vertical = 2
        ColumnChart = 2
        Horizontal = 3
        Pie3D = 4
        PieChart3D = 4
        PieDistributed = 5
        PieOffset = 6
        Doughnut = 7
        ResponsesOnly = 8
        ColumnChart3D = 9
        LineChart = 10
        PieChart = 11
        TH = 12
    End Enum

    Enum ResultsDisplayType
        AfterPolling = 0
        DuringPolling = 1
        SlideAddOn = 2
        Window = 3
    End Enum

    Property TPResponseDivisor As TTResponseDivisor
    Property AWResponseDivisor As TTResponseDivisor
    Property AWShowResults As Boolean
    Property AWChartType As TTChartType
    Property AWChartValueFormat As DataValueFormat
    Property AWChartLabelFormat As LabelFormat
    ReadOnly Property AWChartColors As Color()
    ReadOnly Property TableFont As Font

End Interface

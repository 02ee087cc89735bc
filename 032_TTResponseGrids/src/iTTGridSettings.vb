''' <summary>Response grid preferences: the showbar's (TP) and the Anywhere bar's (TPAW) grid type, cell text and font size.</summary>
Public Interface iTTGridSettings

    ''' <summary>What each cell of the grid shows besides its responded colour.</summary>
    Enum eCellText
        Name = 0
        DeviceId = 1
        NameAndDeviceId = 2
        Number = 3
        AllResponses = 4
        CorrectResponses = 5
    End Enum

    Property TPResponseGridType As TTQuestion.TTResponseGrid
    Property TPCellText As eCellText
    Property TPFontSize As Integer
    Property AWResponseGrid As Boolean
    Property TPAWResponseGridType As TTQuestion.TTResponseGrid
    Property TPAWCellText As eCellText
    Property TPAWFontSize As Integer

End Interface

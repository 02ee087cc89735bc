''' <summary>
''' Plain container of four Double statistics fields with no logic.
''' </summary>
Public Class QuestionStatisticsData
    Public mean As Double
    Public median As Double
    Public variance As Double
    Public standardDeviation As Double
End Class

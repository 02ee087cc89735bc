' Contract shared by chart implementations. Each one reports its chart type and whether it is a
' graph. It adds a chart for a TTQuestion to a slide and fills it from TTResults in a chosen
' number format. It can also reset, clear, animate or de-animate that chart shape, or open the
' workbook behind it.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Lorvonia.TTSessionLibrary
''' <summary>
''' interface definition for any classes providing charts
''' </summary>
Public Interface ITPChart
    ''' <summary>
    ''' The values are explicit and not contiguous. NONE is -1, below every real chart type.
    ''' </summary>
    Enum TpChartType As Long
        NONE = -1
        VERTICAL = 0
        HORIZONTAL = 1
        OFFSET = 2
        PIE = 3
        DISTRIBUTEDPIE = 4
        DOUGHNUT = 5
        RESPONSESONLY = 9
        M2M = 10
        THREE_D_COLUMN = 20
        TWO_D_COLUMN = 21
        THREE_D_PIE = 22
        TWO_D_PIE = 23
        THREE_D_DOUGHNUT = 24
        TWO_D_DOUGHNUT = 25
        TWO_D_BAR = 26
        WORDCLOUD = 50
    End Enum

    ReadOnly Property ChartType() As TpChartType
    ReadOnly Property IsGraph() As Boolean
    Function HasAnimation(ByRef oChartShape As Shape) As Boolean
    ''' <summary>
    ''' The slide and chart shape are passed ByRef, so an implementation may replace the caller's
    ''' reference. isNewSlide tells it whether the slide was just created.
    ''' </summary>
    Sub AddChart(question As TTQuestion, ByRef slide As Slide, ByVal slideType As ITPSlide.TPSlideType,
                 isNewSlide As Boolean)
    Sub ShowResults(results As TTResults, ByRef chartShape As Shape, numberFormat As TTTPSettings.DataValueFormat,
                    ByRef slide As Slide)

    Sub ResetChart(question As TTQuestion, ByRef chartShape As Shape, ByRef slide As Slide)
    Sub ClearChart(question As TTQuestion, ByRef chartShape As Shape, ByRef slide As Slide)
    Sub AddAnimation(ByRef chartShape As Shape)
    Sub RemoveAnimation(ByRef chartShape As Shape)
    Sub OpenWorkbook(ByRef chartshape As Shape, ByRef slide As Slide)

End Interface

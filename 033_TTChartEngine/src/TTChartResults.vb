''' <summary>The data one chart image is drawn from: a title, the bars and the number the percentages are taken of.</summary>
Public Class TTChartResults

    ''' <summary>One bar: the answer's name, its bullet label, its count, and x, the value of a bar in a comparison chart.</summary>
    Public Class TTChartResult
        Public name As String
        Public label As String
        Public count As Double
        Public x As Double

        Public Sub New(ByVal sName As String, ByVal sLabel As String, ByVal dCount As Double, ByVal dX As Double)
            name = sName
            label = sLabel
            count = dCount
            x = dX
        End Sub
    End Class

    Public name As String = String.Empty
    Public results As New List(Of TTChartResult)
    ''' <summary>The divisor of the percentages (responses, responders or participants; 100 for data given in percent).</summary>
    Public responseCount As Double
    ''' <summary>The page size when the results are paged (0 when not): the chart keeps that many bar places.</summary>
    Public setsize As Integer
    ''' <summary>The highest count over all pages.</summary>
    Public highest As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal sName As String, ByVal dResponseCount As Double)
        name = sName
        responseCount = dResponseCount
    End Sub

End Class

' Fixes the stats type to standard deviation; the inherited AddObject uses it to name, tag and
' label the stat box.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Lorvonia.TTSessionLibrary

Public Class TPStatsStandardDeviation
	Inherits TPStats

	Public Overrides Sub FormatObject(ByRef slide As PowerPoint.Slide, slideType As iTPSlide.TPSlideType)


	End Sub

    ''' <summary>
    ''' Returns Type of Stats
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property StatsType As TpStatsType
        Get
            ' Value 3 gives group TPStat_3 and a 400-wide box, not 250.
            Return TpStatsType.STANDARD_DEVIATION
        End Get
    End Property
End Class

' Fixes the stats type to variance; the inherited AddObject uses it to name, tag and label the
' stat box.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Lorvonia.TTSessionLibrary

Public Class TPStatsVariance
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
            ' VARIANCE is 2, so the group is named TPStat_2.
            Return TpStatsType.VARIANCE
        End Get
    End Property

End Class

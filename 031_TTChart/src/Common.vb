''' <summary>The chart library's start-up: the main program hands over its chart settings once.</summary>
Public NotInheritable Class Common

    Private Sub New()
    End Sub

    ''' <summary>The settings given to Initialize; Nothing until then.</summary>
    Public Shared ReadOnly Property Settings As ITTChartSettings

    Public Shared Sub Initialize(ByVal oSettings As ITTChartSettings)
        _Settings = oSettings
    End Sub

End Class

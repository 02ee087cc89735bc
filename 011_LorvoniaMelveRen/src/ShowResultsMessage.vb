' Sends chart results for review to /sessionApi/reviewResults as a list of ChartDataValue entries
' that callers add to values, which starts empty.
Imports System.Collections.Generic

Public Class ShowResultsMessage
    Inherits TurningCommMessage
    Public values As List(Of ChartDataValue)

    Public Sub New(sessionId As String)
        MyBase.New(sessionId)
        values = New List(Of ChartDataValue)
    End Sub

    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.SHOW_RESULTS
        End Get
    End Property
    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/reviewResults"
        End Get
    End Property
    ''' <summary>
    ''' count and percent are nullable, so an entry can carry either one and leave the other as
    ''' Nothing.
    ''' </summary>
    Public Class ChartDataValue
        Public count As Integer?
        Public percent As Double?
        Public color As List(Of Integer)
        Public label As String
    End Class
End Class

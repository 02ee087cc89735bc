' Sends the correct answer for review to /sessionApi/reviewCorrectAnswer. Instances come only from
' Create, which copies the answer list, rectangles and range bounds from an RWCorrectAnswerInfo.
' Parts that are Nothing in the source stay Nothing here.
Imports System.Collections.Generic

Class ShowCorrectAnswerMessage
    Inherits TurningCommMessage
    ''' <summary>
    ''' All four answer forms start as Nothing, and Create fills only those that the info object
    ''' provides.
    ''' </summary>
    Public correctAnswerList As List(Of String) = Nothing
    Public correctAnswerRectangles As List(Of RWCorrectAnswerRectangle) = Nothing
    Public rangeMin As String = Nothing
    Public rangeMax As String = Nothing
    Public Overrides ReadOnly Property type As String
        Get
            Return TurningCommMessage.REVIEW_CORRECT_ANSWER
        End Get
    End Property

    Public Overrides ReadOnly Property Uri As String
        Get
            Return "/sessionApi/reviewCorrectAnswer"
        End Get
    End Property

    ''' <summary>
    ''' Making this constructor private means Create is the only way to get an instance.
    ''' </summary>
    Private Sub New(sessionId As String)
        MyBase.New(sessionId)
    End Sub

    ''' <summary>
    ''' Create returns Nothing when correctAnswerInfo is Nothing. Lists are shared with the info
    ''' object rather than copied. For example, info built with New("A") gives correctAnswerList
    ''' ["A"] and leaves the rectangles and both range values Nothing.
    ''' </summary>
    Public Shared Function Create(sessionId As String, correctAnswerInfo As RWCorrectAnswerInfo) As ShowCorrectAnswerMessage
        Dim result As ShowCorrectAnswerMessage = Nothing
        If (correctAnswerInfo IsNot Nothing) Then
            result = New ShowCorrectAnswerMessage(sessionId)
            If (correctAnswerInfo.CorrectAnswerList IsNot Nothing) Then
                result.correctAnswerList = correctAnswerInfo.CorrectAnswerList
            End If
            If (correctAnswerInfo.CorrectAnswerRectangles IsNot Nothing) Then
                result.correctAnswerRectangles = correctAnswerInfo.CorrectAnswerRectangles
            End If
            If (correctAnswerInfo.RangeMin IsNot Nothing) Then
                result.rangeMin = correctAnswerInfo.RangeMin
            End If
            If (correctAnswerInfo.RangeMax IsNot Nothing) Then
                result.rangeMax = correctAnswerInfo.RangeMax
            End If
        End If
        Return result
    End Function
End Class

Imports System.Collections.Generic

''' <summary>
''' Holds the correct answer for a question as a list of keys, as rectangles, as a string range, or
''' as a list plus a range.
''' </summary>
Public Class RWCorrectAnswerInfo
    Private _correctAnswerList As List(Of String) = Nothing
    ''' <summary>
    ''' The getter hands out the stored list itself, so callers can change its contents.
    ''' </summary>
    Public ReadOnly Property CorrectAnswerList As List(Of String)
        Get
            Return Me._correctAnswerList
        End Get
    End Property

    ''' <summary>
    ''' Range bounds are kept as strings. Nothing means no bound was given.
    ''' </summary>
    Private _rangeMin As String = Nothing
    Private _rangeMax As String = Nothing
    Private _correctAnswerRectangles As List(Of RWCorrectAnswerRectangle) = Nothing

    Public ReadOnly Property CorrectAnswerRectangles As List(Of RWCorrectAnswerRectangle)
        Get
            Return Me._correctAnswerRectangles
        End Get
    End Property

    Public ReadOnly Property RangeMin As String
        Get
            Return Me._rangeMin
        End Get
    End Property

    Public ReadOnly Property RangeMax As String
        Get
            Return Me._rangeMax
        End Get
    End Property


    ''' <summary>
    ''' Creates an instance for a single correct answer.
    ''' </summary>
    ''' <param name="correctAnswer">The answer key (i.e. "A").</param>
    Public Sub New(correctAnswer As String)
        ' The key is wrapped in a new one-element list, even when the key is Nothing.
        MyBase.New()
        Me._correctAnswerList = New List(Of String)
        Me._correctAnswerList.Add(correctAnswer)
        Me._rangeMax = Nothing
        Me._rangeMin = Nothing
    End Sub

    ''' <summary>
    ''' Creates an instance for a list of correct answers.
    ''' </summary>
    ''' <param name="correctAnswerList">A list of answer keys (i.e. "A", "C").</param>
    Public Sub New(correctAnswerList As List(Of String))
        MyBase.New()
        ' The caller's list is stored by reference, not copied.
        Me._correctAnswerList = correctAnswerList
        Me._rangeMax = Nothing
        Me._rangeMin = Nothing
    End Sub

    ''' <summary>
    ''' Only rectangles are set. CorrectAnswerList stays Nothing.
    ''' </summary>
    Public Sub New(correctAnswerRectangles As List(Of RWCorrectAnswerRectangle))
        MyBase.New()
        Me._correctAnswerRectangles = correctAnswerRectangles
        Me._rangeMax = Nothing
        Me._rangeMin = Nothing
    End Sub
    ''' <summary>
    ''' Creates an instance for a range of correct answers
    ''' </summary>
    ''' <param name="rangeMin">The minimum value of the range, inclusive.</param>
    ''' <param name="rangeMax">The maximum value of the range, inclusive.</param>
    Public Sub New(rangeMin As String, rangeMax As String)
        ' The answer list and the rectangles stay Nothing, so only the range is sent.
        MyBase.New()
        Me._rangeMin = rangeMin
        Me._rangeMax = rangeMax
        Me._correctAnswerList = Nothing
    End Sub

    ''' <summary>
    ''' Creates an instance for a single correct answer or range of correct answers.
    ''' </summary>
    ''' <param name="correctAnswer">The answer key (i.e. "A").</param>
    ''' <param name="rangeMin">The minimum value of the range, inclusive.</param>
    ''' <param name="rangeMax">The maximum value of the range, inclusive.</param>
    Public Sub New(correctAnswer As String, rangeMin As String, rangeMax As String)
        MyBase.New()
        Me._correctAnswerList = New List(Of String)
        Me._correctAnswerList.Add(correctAnswer)
        Me._rangeMax = rangeMax
        Me._rangeMin = rangeMin
    End Sub

    ''' <summary>
    ''' Creates an instance for a list of correct answers or range of correct answers.
    ''' </summary>
    ''' <param name="correctAnswerList">A list of answer keys (i.e. "A", "C").</param>
    ''' <param name="rangeMin">The minimum value of the range, inclusive.</param>
    ''' <param name="rangeMax">The maximum value of the range, inclusive.</param>
    Public Sub New(correctAnswerList As List(Of String), rangeMin As String, rangeMax As String)
        ' The caller's list is kept by reference along with both bounds.
        MyBase.New()
        Me._correctAnswerList = correctAnswerList
        Me._rangeMin = rangeMin
        Me._rangeMax = rangeMax
    End Sub

End Class

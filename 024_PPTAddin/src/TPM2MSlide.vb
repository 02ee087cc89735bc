' Implements the moment-to-moment polling slide, which supports no slide objects and streams live
' results into its chart. StartPolling turns the question's parent list into UTF-8 text and sends
' it over the named pipe with the slide image HTML, then records the presentation and marks the
' slide as polling. ShowM2MResults draws only while IsPolling is set and the chart is of the
' moment-to-moment kind.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports System.Text
Imports Turning.TTNamedPipe.Messages

Public Class TPM2MSlide
    Inherits TPPollingSlide

    ''' <summary>
    ''' Time of the last chart refresh attempt, used to limit ShowM2MResults to one redraw every
    ''' half second.
    ''' </summary>
    Private _lastM2MUpdate As DateTime = Now

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub ValidateSlide()

        MyBase.ValidateSlide()
    End Sub

    Public Overrides ReadOnly Property SupportsObjects As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Sub Convert2008Slide(ByRef slide As Slide)
        Dim session As TTSession = New TTSession(TTSessionType.Unknown)
        _slide = slide
        _question = session.AddQuestion(TTQuestionType.M2M)
        slide.Tags.Add("Type", ITPSlide.TPSlideType.M2MSlide)
        ' Only an existing shape named TPChart gets the chart type tag; a slide without one is
        ' converted without it.
        Dim shp = GetShape(slide, "TPChart")
        If shp IsNot Nothing Then
            shp.Tags.Add("Type", ITPChart.TpChartType.M2M)
        End If

        MyBase.Convert2008Slide(slide)
        SaveSlide()

    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As Slide)
        MyBase.PopulateSlide(slide)
        Dim question = CType(_question, M2MQuestion)
        slide.Shapes(2).Delete()
    End Sub

    Protected Overrides Sub StartPolling()
        Dim strm = _question.Parent.SaveQuestionList()
        Dim questionString As String

        ' Sizes the buffer from the stream's current position, so this relies on SaveQuestionList
        ' leaving the stream at its end; the stream is rewound before it is read.
        Dim bytes(CInt(strm.Position - 1)) As Byte
        strm.Position = 0
        strm.Read(bytes, 0, bytes.Length)
        questionString = Encoding.UTF8.GetString(bytes)

        Dim msg As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.Client_PollM2M)
        msg.Value("Question") = questionString
        msg.Value("QuestionHTML") = GetSlideImageHTML()
        g_oPipeClient.SendMessage(msg)

        AddPolledPresentation(_slide.Parent)
        strm.Close()
        IsPolling = True

    End Sub


    Public Sub ShowM2MResults(data As String, seconds As Integer)
        ' Throttle: a call 300 ms after the last update returns at once, and a call at 600 ms goes
        ' ahead.
        Dim sinceLastUpdate As TimeSpan = Now - _lastM2MUpdate
        If sinceLastUpdate.TotalMilliseconds < 500 Then
            Return
        End If
        Try
            Common.SetCulture(Nothing)
            If _chart.ChartType = ITPChart.TpChartType.M2M AndAlso IsPolling Then
                Dim oChartShape = Common.GetShape(_slide, "TPChart")
                CType(_chart, IM2MChart).ShowM2MResults(data, seconds, oChartShape)
                RefreshSlide(oChartShape)
            End If

        Catch ex As Exception
            'do nothing 
        Finally
            ' Set in Finally so that a failed redraw also restarts the half-second window.
            _lastM2MUpdate = Now
            Common.RestoreCulture()
        End Try

    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Moment to Moment"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.M2MSlide
        End Get
    End Property

End Class

' Defines the essay question slide type on top of the shared polling slide base. Converting an
' older slide creates a new essay question in a separate session, tags the slide so its poll opens
' and its chart formats automatically, then hands off to the base conversion and saves.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Turning
Imports Lorvonia.TTSessionLibrary
Imports Turning.TTNamedPipe.Messages
Imports System.Windows.Forms

Public Class TPEssaySlide
    Inherits TPPollingSlide

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub ValidateSlide()
        MyBase.ValidateSlide()
    End Sub

    Public Overrides Sub Convert2008Slide(ByRef slide As Slide)
        Dim session As TTSession = New TTSession(TTSessionType.Unknown)
        _slide = slide
        _question = session.AddQuestion(TTQuestionType.Essay)
        slide.Tags.Add("Type", ITPSlide.TPSlideType.EssaySlide)
        slide.Tags.Add("AutoOpenPoll", "True")
        slide.Tags.Add("AutoFormatChart", "True")
        MyBase.Convert2008Slide(slide)
        SaveSlide()

    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As Slide)
        MyBase.PopulateSlide(slide)
        Dim question = CType(_question, EssayQuestion)
        ' Deletes the slide's second shape after the base has populated the slide; the index is
        ' positional, so the result depends on the layout's shape order.
        slide.Shapes(2).Delete()
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Essay"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.EssaySlide
        End Get
    End Property

End Class

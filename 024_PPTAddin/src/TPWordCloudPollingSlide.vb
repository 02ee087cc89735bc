' Defines the word cloud polling slide, whose question is a short-answer question and whose
' results are shown sorted by count. ValidateSlide checks for shapes named TPQuestion and TPChart.
' Depending on the user's answer, it either adds the missing ones or demotes the slide.
Imports TPSlideType = PPTAddin.ITPSlide.TPSlideType
Imports Lorvonia.TTSessionLibrary
Friend Class TPWordCloudPollingSlide
    Inherits TPPollingSlide

    Sub New()
        MyBase.New()
    End Sub


    Public Overrides Sub PopulateSlide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)
        Dim oShortAnswerQuestion As ShortAnswerQuestion
        Dim oBadAnswersShape As Microsoft.Office.Interop.PowerPoint.Shape

        MyBase.PopulateSlide(oSlide)


        oShortAnswerQuestion = CType(_question, ShortAnswerQuestion)

        ' After the base population the slide's second shape is deleted; a slide with fewer than
        ' two shapes makes this index lookup fail.
        oBadAnswersShape = oSlide.Shapes(2)
        oBadAnswersShape.Delete()

    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "WordCloud"
        End Get
    End Property
    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return TPSlideType.WordCloudSlideV2
        End Get
    End Property

    ' Answers are processed internally
    Public Overrides Sub ShowResults(ByVal oResults As TTResults, Optional ByVal isLivePolling As Boolean = False)
        ' Null results return early and leave _results unchanged; otherwise results are sorted by
        ' count before the base shows them, and stored only afterwards.
        If oResults Is Nothing Then Return
        oResults.SortByCount()
        MyBase.ShowResults(oResults, isLivePolling)
        _results = oResults
    End Sub

    Public Overrides Sub ValidateSlide()
        Dim demoted As Boolean
        Dim hasQuestionShape As Boolean
        If GetShape(_slide, "TPQuestion") IsNot Nothing Then hasQuestionShape = True
        Dim hasChartShape As Boolean
        If GetShape(_slide, "TPChart") IsNot Nothing Then hasChartShape = True

        ' The prompt lists each missing shape on its own line. No demotes the slide, and Yes adds
        ' only what is missing; if both shapes exist, no prompt appears.
        If Not hasQuestionShape OrElse Not hasChartShape Then
            Dim strMessage As String
            strMessage = DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex)
            strMessage = strMessage & vbCrLf
            If Not hasQuestionShape Then
                strMessage = strMessage & vbCrLf & "-" & My.Resources.Localization.MustContainQuestionText
            End If
            If Not hasChartShape Then
                strMessage = strMessage & vbCrLf & "-" & My.Resources.Localization.MustContainChart
            End If
            strMessage = strMessage & vbCrLf & vbCrLf & DisplayString(My.Resources.Localization.AutoFixPrompt, My.Application.Info.ProductName)

            strMessage = strMessage & vbCrLf & My.Resources.Localization.DemoteSlideDescription
            If CYVIRO.TTMsgBox.ShowForm(strMessage, MsgBoxStyle.YesNo, My.Application.Info.ProductName) = Windows.Forms.DialogResult.No Then
                demoted = True
            Else

                If hasQuestionShape = False Then
                    RepairQuestionShape()
                End If
                If hasChartShape = False Then
                    AddChart(ITPSlide.TPSlideType.WordCloudSlideV2, ITPChart.TpChartType.WORDCLOUD, False)
                End If
            End If
        End If

        If demoted = True Then
            DemoteSlide()
        End If
    End Sub

End Class

' Provides the team leaderboard variant of the leaderboard slide. It keeps its options as slide
' tags: the number of teams to show, whether teams below one point are included, and the score
' calculation. PopulateSlide or Convert2008Slide first sets these tags from global settings, and
' ApplySetting can change them later. When the slideshow advances, the tags go with a team-scores
' request through the pipe client. The reply is parsed and passed to the base class's
' DisplayResults and RefreshTable. ValidateSlide checks that the "TPLeaderBoardTable" shape still
' exists, then either demotes the slide or adds the table back.
Imports Turning
Imports Microsoft.Office.Interop

Public Class TPTeamLeaderboardSlide
    Inherits TPLeaderBoardSlide
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Team Leaderboard"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.TeamLeaderboardSlide
        End Get
    End Property

    Public Overrides Sub ApplySetting(setting As String, value As String)
        ' Keys are lower-cased first, so matching ignores case, and any key not listed goes to the
        ' base class. CType throws if the value text does not convert, such as "abc" for the
        ' display count.
        Select Case LCase(setting)

            Case "tpteamdisplaycount"
                _slide.Tags.Add("NumberToDisplay", CType(value, Integer))
            Case "tpincludeteamswithnegativepoints"
                _slide.Tags.Add("DisplayPointsLessThanOne", CType(value, Boolean))
            Case "tpscorecalculation_teamscores"
                SetScoringCalculation(CType(value, TTTPSettings.ScoreCalculation))
            Case Else
                MyBase.ApplySetting(setting, value)

        End Select
    End Sub

    Public Overrides Sub HandleSlideOpen()
        MyBase.HandleSlideOpen()
    End Sub

    Public Overrides Sub HandleSlideShowNextSlide()
        ' The request carries the data-point count and the two option tags as they stand on the
        ' slide. GetData's reply replaces the request in result, and its "Results" value is parsed
        ' by GetResults before being drawn.
        Dim result As TTNamedPipe.TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.TPMsg_GetTeamScores)
        result.Value("Count") = _dataPoints
        result.Value("ScoreCalculation") = _slide.Tags("ScoreCalculation")
        result.Value("DisplayPointsLessThanOne") = _slide.Tags("DisplayPointsLessThanOne")
        result = g_oPipeClient.GetData(result, 2000)
        Dim results As TTSessionLibrary.TTResults = GetResults(result.Value("Results"))
        DisplayResults(results)
        RefreshTable()

    End Sub

    Public Overrides Sub Convert2008Slide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)

        ' Sets _slide first, so that SetScoringCalculation and the base helpers below act on the
        ' slide being converted.
        _slide = slide
        slide.Tags.Add("Type", ITPSlide.TPSlideType.TeamLeaderboardSlide)

        ' The loop runs backwards because deleting a shape shifts the higher indexes down. For
        ' example, going forward and deleting shape 2 would move shape 3 into slot 2 and skip it.
        For i As Integer = slide.Shapes.Count To 1 Step -1
            If slide.Shapes.item(i).Name = "TPBoardTitle" Then
                slide.Shapes.item(i).Name = "TPLeaderBoardTitle"
            ElseIf Not slide.Shapes.item(i).Tags("IsScores") = "" Then
                slide.Shapes.item(i).Delete()
            End If
        Next

        AddTable(ITPSlide.TPSlideType.TeamLeaderboardSlide, slide)
        ' New or converted slides take their initial options from the global team settings.
        slide.Tags.Add("NumberToDisplay", g_oSettings.TeamDisplayCount)
        SetScoringCalculation(g_oSettings.ScoreCalculation_TeamScores)
        slide.Tags.Add("DisplayPointsLessThanOne", g_oSettings.IncludeTeamsWithNegativePoints)

    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.PopulateSlide(slide)
        ' This relies on the base layout putting the title at index 1 and a second shape at index
        ' 2 that the table replaces. With fewer than two shapes, Item(2) throws.
        Dim Title As PowerPoint.Shape = slide.Shapes.Item(1)
        Title.TextFrame.TextRange.Text = My.Resources.Localization.TeamScores
        Title.Name = "TPLeaderBoardTitle"
        slide.Shapes.Item(2).Delete()
        AddTable(ITPSlide.TPSlideType.TeamLeaderboardSlide, slide)
        slide.Tags.Add("NumberToDisplay", g_oSettings.TeamDisplayCount)
        SetScoringCalculation(g_oSettings.ScoreCalculation_TeamScores)
        slide.Tags.Add("DisplayPointsLessThanOne", g_oSettings.IncludeTeamsWithNegativePoints)
    End Sub

    Public Overrides Sub ResetSlide()
        MyBase.ResetSlide()

    End Sub

    Public Overrides Sub ValidateSlide()

        Dim bHasTable As Boolean

        If Not Common.GetShape(_slide, "TPLeaderBoardTable") Is Nothing Then
            bHasTable = True
        End If

        If Not bHasTable Then
            ' Answering No demotes the slide to a regular slide. Any other answer re-adds the
            ' missing table in place.
            If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbNewLine & vbNewLine & "-" & My.Resources.Localization.MustContainTable & vbNewLine & vbNewLine & My.Resources.Localization.AutoFixPrompt & vbNewLine & My.Resources.Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = DialogResult.No Then
                '  We should demote this slide to a regular slide
                DemoteSlide()
            Else
                AddTable(ITPSlide.TPSlideType.TeamLeaderboardSlide, _slide)
            End If

        End If

    End Sub

End Class

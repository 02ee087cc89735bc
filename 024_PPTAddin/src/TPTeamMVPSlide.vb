' Provides the team MVP variant of the leaderboard slide. It keeps its options as slide tags, and
' PopulateSlide or Convert2008Slide first fills them from the global participant-score settings.
' When the slideshow advances, it sends an MVP-scores request through the pipe client, adding a
' ParticipantDisplay tag to the count and score options. Unlike the team leaderboard, it writes
' the reply into the "TPLeaderBoardTable" table itself and then calls RefreshTable. ValidateSlide
' restores a missing table or demotes the slide, as the team leaderboard does.
Imports Turning
Imports Microsoft.Office.Interop

Public Class TPTeamMVPSlide
    Inherits TPLeaderBoardSlide

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Team MVP"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType() As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.TeamMVPSlide
        End Get
    End Property

    Public Overrides Sub HandleSlideOpen()
        MyBase.HandleSlideOpen()
    End Sub

    Public Overrides Sub HandleSlideShowNextSlide()
        Dim result As TTNamedPipe.TTMessage = g_oPipeClient.CreateMessage(Turning.TTNamedPipe.Messages.ClientMessages.TPMsg_GetMVPScores)
        result.Value("Count") = _dataPoints
        result.Value("ScoreCalculation") = _slide.Tags("ScoreCalculation")
        result.Value("DisplayPointsLessThanOne") = _slide.Tags("DisplayPointsLessThanOne")
        result.Value("ParticipantDisplay") = _slide.Tags("ParticipantDisplay")
        result = g_oPipeClient.GetData(result, 2000)

        Dim results As TTSessionLibrary.TTResults = GetResults(result.Value("Results"))

        Dim shape As PowerPoint.Shape
        Dim NumberToDisplay As Integer

        ' An empty "NumberToDisplay" tag falls back to 10 rows.
        If Not _slide.Tags("NumberToDisplay") = "" Then
            NumberToDisplay = CType(_slide.Tags("NumberToDisplay"), Integer)
        Else
            NumberToDisplay = 10
        End If

        shape = Common.GetShape(_slide, "TPLeaderBoardTable")
        If Not shape Is Nothing Then
            ' A shape with the expected name but no table is left alone, and nothing is written to
            ' it.
            If shape.HasTable = True Then

                Dim tbl As PowerPoint.Table = shape.Table
                ' Entry i goes to row i+2 and row 1 is never written, so the table needs at least
                ' NumberToDisplay+1 rows and three columns, or Cell throws. With 10 rows to
                ' display and 3 results, rows 2-4 are filled and rows 5-11 are cleared.
                For i As Integer = 0 To NumberToDisplay - 1
                    If results.Results.Count > i Then
                        ' The count is rounded to two decimals before it becomes the cell text, so
                        ' 12.346 shows as 12.35.
                        tbl.Cell(i + 2, 1).Shape.TextFrame.TextRange.Text = Math.Round(results.Result(i).Count, 2)

                        Dim displayName As String

                        displayName = results.Result(i).SecondaryName
                        ' Secondary names longer than 26 characters are cut to 24 characters plus
                        ' "...". A 30-character name therefore shows as 27 characters, while names
                        ' of 25 or 26 characters stay whole.
                        If displayName.Length > 26 Then
                            displayName = displayName.Substring(0, 24) & "..."
                        End If
                        tbl.Cell(i + 2, 2).Shape.TextFrame.TextRange.Text = displayName

                        displayName = results.Result(i).Name
                        ' Names longer than 24 characters are cut to 20 characters plus "...",
                        ' which makes 23 characters in total.
                        If displayName.Length > 24 Then
                            displayName = displayName.Substring(0, 20) & "..."
                        End If
                        tbl.Cell(i + 2, 3).Shape.TextFrame.TextRange.Text = displayName

                    Else
                        ' Rows with no result are blanked, so values from an earlier, longer
                        ' result list don't remain on screen.
                        tbl.Cell(i + 2, 1).Shape.TextFrame.TextRange.Text = ""
                        tbl.Cell(i + 2, 2).Shape.TextFrame.TextRange.Text = ""
                        tbl.Cell(i + 2, 3).Shape.TextFrame.TextRange.Text = ""
                    End If
                Next
            End If
        End If

        RefreshTable()

    End Sub

    Public Overrides Sub Convert2008Slide(ByRef oSlide As Microsoft.Office.Interop.PowerPoint.Slide)

        _slide = oSlide
        ' The "Type" tag marks the converted slide as a team MVP slide.
        oSlide.Tags.Add("Type", ITPSlide.TPSlideType.TeamMVPSlide)

        ' The loop runs backwards so that deletions don't shift shapes that have not been checked
        ' yet.
        For i As Integer = oSlide.Shapes.Count To 1 Step -1
            If oSlide.Shapes.item(i).Name = "TPMVPTitle" Then
                oSlide.Shapes.item(i).Name = "TPLeaderBoardTitle"
            ElseIf Not oSlide.Shapes.item(i).Tags("IsScores") = "" Then
                oSlide.Shapes.item(i).Delete()
            End If
        Next

        AddTable(ITPSlide.TPSlideType.TeamMVPSlide, oSlide)
        ' The participant display, row count and score calculation all come from the
        ' participant-score settings. No display-points tag is set here, so the request sends
        ' whatever that tag holds.
        SetParticipantDisplay(g_oSettings.ParticipantInfo_ParticipantScores)
        oSlide.Tags.Add("NumberToDisplay", g_oSettings.ParticipantCount_ParticipantScores)
        SetScoringCalculation(g_oSettings.ScoreCalculation_ParticipantScores)
    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As Microsoft.Office.Interop.PowerPoint.Slide)
        MyBase.PopulateSlide(slide)

        ' As in PopulateSlide for team leaderboards, index 1 is taken as the title and index 2 as
        ' the shape the table replaces.
        Dim Title As PowerPoint.Shape = slide.Shapes.Item(1)
        Title.TextFrame.TextRange.Text = My.Resources.Localization.TeamMVP
        Title.Name = "TPLeaderBoardTitle"

        slide.Shapes.Item(2).Delete()
        AddTable(ITPSlide.TPSlideType.TeamMVPSlide, slide)
        SetParticipantDisplay(g_oSettings.ParticipantInfo_ParticipantScores)
        slide.Tags.Add("NumberToDisplay", g_oSettings.ParticipantCount_ParticipantScores)
        SetScoringCalculation(g_oSettings.ScoreCalculation_ParticipantScores)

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
            ' Answering No demotes the slide to a regular slide. Any other answer adds the table
            ' again.
            If CYVIRO.TTMsgBox.ShowForm(Common.DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbNewLine & vbNewLine & "-" & My.Resources.Localization.MustContainTable & vbNewLine & vbNewLine & My.Resources.Localization.AutoFixPrompt & vbNewLine & My.Resources.Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = DialogResult.No Then
                '  We should demote this slide to a regular slide
                DemoteSlide()
            Else
                AddTable(ITPSlide.TPSlideType.TeamMVPSlide, _slide)
            End If

        End If

    End Sub

End Class

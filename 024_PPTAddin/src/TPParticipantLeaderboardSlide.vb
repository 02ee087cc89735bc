' Implements the participant leaderboard slide, which shows the top participants in a table named
' TPLeaderBoardTable. Conversion and population both set up the title shape, add the table, and
' copy the display count, participant display and score calculation from global settings onto the
' slide; ApplySetting later changes those same values. When the show advances, the leaders are
' requested over the named pipe using the stored values, and the results are written into the
' table.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Turning
Imports Turning.TTNamedPipe
Imports TTMessage = Turning.TTNamedPipe.TTMessage
Imports Turning.TTNamedPipe.Messages
Imports Lorvonia.TTSessionLibrary

Public Class TPParticipantLeaderboardSlide
    Inherits TPLeaderBoardSlide

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Participant Leaderboard"
        End Get
    End Property

    Public Overrides ReadOnly Property SlideType As ITPSlide.TPSlideType
        Get
            Return ITPSlide.TPSlideType.ParticipantLeaderboardSlide
        End Get
    End Property

    Public Overrides Sub ApplySetting(ByVal setting As String, ByVal value As String)

        ' Setting names are matched without regard to case. Each recognised value must convert to
        ' an integer or CInt throws, and unknown names are passed to the base class.
        Select Case LCase(setting)
            Case "tpparticipantcount_participantscores"
                _slide.Tags.Add("NumberToDisplay", CInt(value))
            Case "tpparticipantinfo_participantscores"
                SetParticipantDisplay(CInt(value))
            Case "tpscorecalculation_participantscores"
                SetScoringCalculation(CInt(value))
            Case Else
                MyBase.ApplySetting(setting, value)
        End Select
    End Sub

    Public Overrides Sub HandleSlideOpen()
        MyBase.HandleSlideOpen()
    End Sub

    Public Overrides Sub HandleSlideShowNextSlide()
        Dim msgData As TTMessage = g_oPipeClient.CreateMessage(ClientMessages.Client_FindParticipantLeaders)
        msgData.Value("Count") = _dataPoints
        msgData.Value("ScoreCalculation") = _slide.Tags("ScoreCalculation")
        msgData.Value("ParticipantDisplay") = _slide.Tags("ParticipantDisplay")
        ' Waits for the pipe reply, passing 2000 as the wait limit, and replaces the request
        ' message with the response.
        msgData = g_oPipeClient.GetData(msgData, 2000)
        Dim results As TTResults = GetResults(msgData.Value("Results"))

        DisplayResults(results)
        RefreshTable()
    End Sub

    Public Overrides Sub Convert2008Slide(ByRef slide As Slide)
        _slide = slide
        slide.Tags.Add("Type", ITPSlide.TPSlideType.ParticipantLeaderboardSlide)
        ' Walks backwards because deleting a shape shifts the indexes of the shapes after it. The
        ' renamed title skips the IsScores check; any other shape carrying a non-empty IsScores
        ' tag is removed.
        For i = slide.Shapes.Count To 1 Step -1
            If slide.Shapes(i).Name = "TPBoardTitle" Then
                slide.Shapes(i).Name = "TPLeaderBoardTitle"
                Continue For
            End If
            If slide.Shapes(i).Tags("IsScores") <> "" Then
                slide.Shapes(i).Delete()
            End If
        Next
        AddTable(ITPSlide.TPSlideType.ParticipantLeaderboardSlide, slide)
        SetParticipantDisplay(g_oSettings.ParticipantInfo_ParticipantScores)
        slide.Tags.Add("NumberToDisplay", g_oSettings.ParticipantCount_ParticipantScores)
        SetScoringCalculation(g_oSettings.ScoreCalculation_ParticipantScores)
    End Sub

    Public Overrides Sub PopulateSlide(ByRef slide As Slide)
        MyBase.PopulateSlide(slide)
        ' Treats the first shape as the title and deletes the second before adding the table, so
        ' the result depends on the layout's shape order.
        With slide.Shapes(1)
            .TextFrame.TextRange.Text = My.Resources.Localization.ParticipantLeaders
            .Name = "TPLeaderBoardTitle"
        End With
        slide.Shapes(2).Delete()
        AddTable(ITPSlide.TPSlideType.ParticipantLeaderboardSlide, slide)
        SetParticipantDisplay(g_oSettings.ParticipantInfo_ParticipantScores)
        slide.Tags.Add("NumberToDisplay", g_oSettings.ParticipantCount_ParticipantScores)
        SetScoringCalculation(g_oSettings.ScoreCalculation_ParticipantScores)
    End Sub
    Public Overrides Sub ValidateSlide()
        Dim foundTable As Boolean
        If GetShape(_slide, "TPLeaderBoardTable") IsNot Nothing Then foundTable = True
        ' The prompt appears only when the table is missing. Answering No demotes the slide, and
        ' any other answer adds a new table instead.
        If Not foundTable AndAlso CYVIRO.TTMsgBox.ShowForm(DisplayString(My.Resources.Localization.DraleZaCorrections, My.Application.Info.ProductName, _slide.SlideIndex) & vbNewLine + vbNewLine & "-" & My.Resources.Localization.MustContainTable + vbNewLine + vbNewLine & My.Resources.Localization.AutoFixPrompt + vbNewLine & My.Resources.Localization.DemoteSlideDescription, MsgBoxStyle.YesNo, My.Application.Info.ProductName, Nothing, "OK") = DialogResult.No Then
            DemoteSlide()
        ElseIf Not foundTable Then
            AddTable(ITPSlide.TPSlideType.ParticipantLeaderboardSlide, _slide)
        End If

    End Sub
End Class

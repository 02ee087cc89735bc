' Answers the add-in's ranking chart slide: the ranking data it sends, scored from the session's answers.
Imports Lorvonia.TTSessionLibrary
Imports Turning.TTNamedPipe.Messages
Imports TTMessage = Turning.TTNamedPipe.TTMessage

Module RankingWizard

    Public Function BuildRankingResults(ByVal oMsg As TTMessage) As TTMessage
        Dim oResponse As TTMessage = g_oPipeServer.CreateMessage(ServerMessages.Response, oMsg.ID)
        Dim oData As TTRankingData = New TTRankingData(m_oSession).LoadText(oMsg.Value("RankingData"))
        oResponse.Value("Results") = TTRankingItem.SaveText(oData.GetResults())
        Return oResponse
    End Function

End Module

' Own self-paced types the part's files use: polling state, progress and time-limit kinds, the themed panel, the open-session prompt, responder states.
Imports Lorvonia.TTSessionLibrary

''' <summary>AcceptingLogins is 0: the toggle starts the test from it (InternalTogglePolling).</summary>
Public Enum TTPollingState
    AcceptingLogins = 0
    PollingOpen = 1
    PollingClosed = 2
End Enum

Public Enum AKProgressType
    UpdateParticipantInfo
    UpdateResponse
    UpdateFeedback
    UpdateAnswer
End Enum

''' <summary>Same order as ITTTKSettings.TimeLimit (TKSettings.TimeLimit holds the list index).</summary>
Public Enum AKPollingTimeLimitEnum
    None = 0
    TimeLimit = 1
    EndTime = 2
End Enum

''' <summary>CYVIRO's themed panel with the colour settings the part's designers give it.</summary>
Public Class TPPanel
    Inherits CYVIRO.TTPanel
    Public Property DarkGradientColor As Color
    Public Property LightGradientColor As Color
    Public Property UseManualColorBounds As Boolean
    Public Property PillInset_Top As Integer
End Class

''' <summary>Asked before logins reopen on a session that already ran: start a new session or continue this one.</summary>
Friend Class frmOpenSession
    Public Enum Result
        Cancel
        StartNew
        ContinueCurrent
    End Enum

    Public Shared Function ShowForm() As Result
        ' The prompt reports its second button when closed any other way, so that one cancels.
        Select Case CYVIRO.TTPrompt.ShowForm(My.Resources.Localization.OpenSessionPrompt, AKNAME, My.Resources.Localization.StartNewSession, My.Resources.Localization.Cancel, My.Resources.Localization.ContinueCurrentSession)
            Case CYVIRO.TTPrompt.ePromptResults.Button1
                Return Result.StartNew
            Case CYVIRO.TTPrompt.ePromptResults.Button3
                Return Result.ContinueCurrent
            Case Else
                Return Result.Cancel
        End Select
    End Function
End Class

''' <summary>Responder test states the part reads that 015's TTResponder.TTTestState does not declare; nothing here sets them.</summary>
Friend Module ResponderStates
    Friend Const Invalid As TTResponder.TTTestState = CType(-2, TTResponder.TTTestState)
    Friend Const Terminated As TTResponder.TTTestState = CType(-3, TTResponder.TTTestState)
End Module

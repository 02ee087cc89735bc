' Collects one wager level per device while a wager question is polled, then attaches those levels
' to a question. Response turns each keypad answer into a fraction from 0 to 1 and keeps only each
' device's latest one. Answer supplies the five matching percentage labels, and ApplyWager copies
' the collected fractions into an OriginalWager on the question.
Imports Lorvonia.TTSessionLibrary
Imports TTUserControls

''' <summary>
''' Used to tally responses to a wager question
''' </summary>
Public Class WagerHandler
	Implements TTPollingObject
	Private oWagers As New SortedList(Of String, Double)
	Private _IsPolling As Boolean = False
	Private _overrideHTML As String = Nothing

	Public Sub New(Optional overrideHTML As String = Nothing)
		_overrideHTML = overrideHTML
	End Sub

	Public Sub Feedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String) Implements TTPollingObject.Feedback
		ControlModule.m_oSession.AddFeedback(New TTMessage(TTMessage.MessageType.INDIVIDUAL_TO_PRESENTER, Feedback, Common.LTrimZeros(DeviceID), ""))
	End Sub

	Public Property BulletStyle As TTBulletStyle Implements TTPollingObject.BulletStyle

	'Tally responses
	Public Sub Response(ByVal Source As String, ByVal DeviceID As String, ByVal Response As String) Implements TTPollingObject.Response
		' With zero-based keypads the answer is shifted up by one so that "0" to "4" line up with
		' "1" to "5"; an answer that is not a number is ignored.
		If Me.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then
			Dim nNumber As Integer
			If Not Integer.TryParse(Response, nNumber) Then Exit Sub
			Response = CStr(nNumber + 1)
		End If

		Dim nResponse As Double
		' For example "3" becomes 0.5, matching the "50%" label at Answer index 2; anything
		' outside "1" to "5" is dropped without being recorded.
		Select Case Response
			Case "1"
				nResponse = 0
			Case "2"
				nResponse = 0.25
			Case "3"
				nResponse = 0.5
			Case "4"
				nResponse = 0.75
			Case "5"
				nResponse = 1
			Case Else
				Exit Sub
		End Select

		' A repeat answer from the same device overwrites its earlier wager, so WagerCount counts
		' devices rather than key presses.
		If oWagers.ContainsKey(DeviceID) Then
			oWagers(DeviceID) = nResponse
		Else
			oWagers.Add(DeviceID, nResponse)
		End If
	End Sub

	'This is used to show "xx responses so far"
	Public ReadOnly Property WagerCount() As Integer
		Get
			Return oWagers.Count
		End Get
	End Property

	'Type of wager
	Public ReadOnly Property Title() As String Implements TTPollingObject.Title
		Get
			Return My.Resources.Localization.OriginalWager
		End Get
	End Property

	Public Sub ApplyWager(ByVal oQuestion As Lorvonia.TTSessionLibrary.TTQuestion)
		' Nothing is applied for a null question; otherwise devices are copied in the SortedList's
		' key order.
		If oQuestion IsNot Nothing Then
			Dim oWager As New OriginalWager(oQuestion)
			For Each sDeviceID As String In oWagers.Keys
				oWager.Wager(sDeviceID) = oWagers.Item(sDeviceID)
			Next
			oQuestion.SetWager(oWager)
		End If
	End Sub

	Public ReadOnly Property Answer(ByVal Index As Integer) As String Implements TTPollingObject.Answer
		Get
			Select Case Index
				Case 0
					Return "0%"
				Case 1
					Return "25%"
				Case 2
					Return "50%"
				Case 3
					Return "75%"
				Case 4
					Return "100%"
				Case Else
					Return ""
			End Select
		End Get
	End Property

	Public ReadOnly Property AnswerCount() As Integer Implements TTPollingObject.AnswerCount
		Get
			Return 5
		End Get
	End Property

	Public Event EndPolling As TTPollingObject.EndPollingEventHandler Implements TTPollingObject.EndPolling

	Public Property IsPolling() As Boolean Implements TTPollingObject.IsPolling
		Get
			Return _IsPolling
		End Get
		Set(ByVal value As Boolean)
			_IsPolling = value
		End Set
	End Property

	Public Event StartPolling As TTPollingObject.StartPollingEventHandler Implements TTPollingObject.StartPolling

	Public ReadOnly Property OverrideHTML() As String Implements TTPollingObject.OverrideHTML
		Get
			Return _overrideHTML
		End Get
	End Property

	Public Sub OnEndPolling() Implements TTPollingObject.OnEndPolling

	End Sub
End Class

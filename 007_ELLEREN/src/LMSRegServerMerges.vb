Imports Turning.Repository
Imports Lorvonia.TTSessionLibrary
Imports VelviTra
Imports CYVIRO

Public Module LMSRegServerMerges

	''' <summary>
	''' Called when the TASResult returns 5, indicating a need to reauthorize, this
	''' will show an alert.
	''' </summary>
	'''
	''' <param name="result">Indicates if a retry or reauthentication is needed</param>
	Public Sub DisplayReauthenticatePrompt(ByRef result As DialogResult)
		TTMsgBox.ShowForm(My.Resources.Localization.CommunicationErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.CommunicationErrorAlertTitle, Nothing, "OK")
		' Cancel is handed back through ByRef, so no retry follows the alert.
		result = DialogResult.Cancel
	End Sub

	''' <summary>
	''' Updates an LMS course with the latest information from TA, but only updates
	''' the activeLicense column.
	''' </summary>
	''' <returns>True on success, false on failure</returns>
	Public Function UpdateActiveLicenseStatusOnly(course As TTCourse, lmsurl As String) As Boolean
		' Subscribe to the DisplayReauthenticatePrompt event of LorviLor
		AddHandler LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt

		' Define list to hold lmsids of all course participants
		Dim lmsIds As New List(Of String)
		For Each item In course.MasterList.Participants
			lmsIds.Add(item.Header("lmsid"))
		Next

		' Retrieve participant information from TA
		Dim lmsParticipants As List(Of ParticipantInfo) = Nothing
		' The service is called with a trailing slash, so ".../lms" becomes ".../lms/".
		If Not lmsurl.EndsWith("/") Then
			lmsurl = lmsurl & "/"
		End If
		Dim res = LorviLor.GetLMSParticipants(lmsurl, lmsIds, lmsParticipants)

		' A failed request (a timeout too) shows the server alert and then returns False below, like any other non-OK
		' result.
		If res = LorviLor.TASResult.UNKNOWN_ERROR Then
			TTMsgBox.ShowForm(My.Resources.Localization.RegistrationServerErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.RegistrationServerErrorAlertTitle, Nothing, "OK")
		End If

		If res <> LorviLor.TASResult.SUCCESS Then
			RemoveHandler LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt
			Return False
		End If

		' Update participant list with participant license status information
		course.UpdateActiveLicenseStatusOnly(lmsParticipants)

		' Unsubscribe to event
		RemoveHandler LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt

		Return True
	End Function

	''' <summary>
	''' Warns the instructor of unlicensed participants when necessary.
	''' </summary>
	''' <param name="participantList">list of participants to check</param>
	''' <param name="showCancel">option to show cancel option on form</param>
	Public Function CheckUnactive(participantList As TTParticipantList, showCancel As Boolean) As Boolean

		Dim unlicensedParticipantList As New List(Of TTParticipant)
		Dim result = True
		For Each p In participantList.Participants
			If p.IsParticipantLicensed = False Then
				' Add participant to the list of unlicensed participants if they
				' are not licensed.
				unlicensedParticipantList.Add(p)
			End If
		Next

		' The dialog appears only when unlicensed participants outnumber seats. For example, 3
		' unlicensed with 5 seats returns True silently, and so does an equal count.
		If unlicensedParticipantList.Count > Repository.UserAccount.SeatCount Then
			Dim alternateWarning As String = Nothing
			' The alternate wording is used only with a valid license. Otherwise the designer text
			' stays.
			If Repository.UserAccount.HasValidLicense Then
				alternateWarning = My.Resources.Localization.UnlicensedParticipantsAlternateWarning
			End If
			Dim warningForm = New frmUnlicensedParticipantsNotification(unlicensedParticipantList, alternateWarning, showCancel)
			' Only Cancel stops the start, and closing the window also returns Cancel. Any other
			' result proceeds.
			If warningForm.ShowDialog = DialogResult.Cancel Then
				result = False
			Else
				result = True
			End If
		Else
			result = True
		End If
		Return result
	End Function

	''' <summary>
	''' Updates the participant list with information from the registration server,
	'''	includes active license information, user id information, and removes any
	''' existing license information.
	''' </summary>
	Public Function UpdateLMSParticipantWithRegServerInfo(participantList As TTParticipantList, lmsUrl As String, skipOnEmpty As Boolean, skipUserId As Boolean) As Boolean

		' Subscribe to the DisplayReauthenticatePrompt event of LorviLor
		AddHandler LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt

		' Define list to hold lmsids of all course participants
		Dim lmsIds As New List(Of String)
		For Each item In participantList.Participants
			lmsIds.Add(UCase(item.Header("lmsid")))
		Next

		' Retrieve participant information from TA
		Dim lmsParticipants As List(Of ParticipantInfo) = Nothing
		If Not lmsUrl.EndsWith("/") Then
			lmsUrl = lmsUrl & "/"
		End If

		' Only the request URL is lowercased. LmsUrl later stores the value before lowercasing.
		Dim res = LorviLor.GetLMSParticipants(LCase(lmsUrl), lmsIds, lmsParticipants)

		If res = LorviLor.TASResult.UNKNOWN_ERROR Then
			TTMsgBox.ShowForm(My.Resources.Localization.RegistrationServerErrorAlertMessage, MsgBoxStyle.OkOnly, My.Resources.Localization.RegistrationServerErrorAlertTitle, Nothing, "OK")
		End If

		' This runs before the result check, so headers are set and devices removed even when the
		' call failed. It is skipped only when skipOnEmpty is set and the server returned nobody.
		If Not skipOnEmpty OrElse lmsParticipants.Count > 0 Then
			' Set additional LmsParticipantList specific settings. (This statement only has an effect if not already set.)
			ConfigureLockedParticipantList(participantList)
		End If

		' The handler is removed on every exit. Leaving it attached would subscribe it twice on
		' the next call.
		If res <> LorviLor.TASResult.SUCCESS Then
			RemoveHandler LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt
			Return False
		End If

		' Merge participant list from TA into course master list (i.e. newParticipantList)
		MergeRegistrationServerInformationIntoLMSImport(participantList, lmsParticipants, skipUserId)

		' Unsubscribe to event
		RemoveHandler LorviLor.DisplayReauthenticatePrompt, AddressOf DisplayReauthenticatePrompt

		' LmsUrl characteristic specific to Lms Import Session
		participantList.LmsUrl = lmsUrl

		Return True
	End Function

	Public Sub ConfigureLockedParticipantList(participantList As TTParticipantList, Optional fromLMS As Boolean = True)

		' Read-only and hidden flags follow fromLMS for LMS-supplied columns. turningid and the
		' license columns are always hidden or read-only.
		participantList.AddHeader("firstname")
		participantList.Header("firstname").IsReadOnly = fromLMS
		participantList.AddHeader("lastname")
		participantList.Header("lastname").IsReadOnly = fromLMS
		participantList.AddHeader("userid")
		participantList.Header("userid").IsReadOnly = fromLMS
		participantList.AddHeader("turningid")
		participantList.Header("turningid").IsHidden = True
		participantList.AddHeader("lmsid")
		participantList.Header("lmsid").IsHidden = fromLMS
		participantList.AddHeader("email")
		participantList.Header("email").IsReadOnly = fromLMS
		participantList.AddHeader("activelicense")
		participantList.Header("activelicense").IsReadOnly = True
		participantList.AddHeader("licenseexpiration")
		participantList.Header("licenseexpiration").IsReadOnly = True

		If fromLMS Then

			' Remove all devices
			For Each p In participantList.Participants
				' Index 0 is unregistered until the list is empty, since For Each cannot modify
				' the list it walks. The loop relies on Unregister removing the device, or it
				' never ends.
				While p.Devices.Count > 0
					p.Unregister(p.Devices(0))
				End While
			Next
		End If
	End Sub

	''' <summary>
	''' Merge registration server information into LMS import.
	''' This methods merges the information about a participant
	''' that is not in the LMS (e.g. Active License) into the list of participants from
	''' the LMS import.
	''' </summary>
	''' <param name="lmsList">list of participants to merge with imported list</param>
	''' <param name="participantInformation">list of participants to merge from registationserver</param>
	''' <param name="skipUserId">skip setting userid</param>
	Public Sub MergeRegistrationServerInformationIntoLMSImport(ByRef lmsList As TTParticipantList, ByRef participantInformation As List(Of ParticipantInfo), skipUserId As Boolean, Optional fromLms As Boolean = True)

		' Keys are uppercased on both sides, so "ab12" and "AB12" match. For a duplicate lmsId the
		' first entry wins and later ones are ignored.
		Dim lmsParticipantKvp = New Dictionary(Of String, ParticipantInfo)()
		For Each item In participantInformation
			If Not lmsParticipantKvp.ContainsKey(UCase(item.lmsId)) Then
				lmsParticipantKvp.Add(UCase(item.lmsId), item)
			End If
		Next

		' Add participant information to course participant list
		For Each p1 In lmsList.Participants
			If lmsParticipantKvp.ContainsKey(UCase(p1.LmsId)) Then
				' For each device registered in TA, add device to participant
				' This details association of a participant and response device

				While p1.Devices.Count > 0
					' Old devices are cleared first, so the server's devices replace the local set
					' instead of adding to it.
					p1.Unregister(p1.Devices(0))
				End While

				Dim regInfo = lmsParticipantKvp(UCase(p1.LmsId))

				' Upserts any currently registered devices
				If regInfo.responseCards IsNot Nothing Then
					For Each i In regInfo.responseCards
						If i IsNot Nothing Then
							p1.Register(i)
						End If
					Next
				End If

				' Upserts currently registered response ware device from TA,
				' ignoring any previously registered response ware device in the
				' LMS.
				If regInfo.responseWareId IsNot Nothing Then
					p1.Register(regInfo.responseWareId)
				End If

				p1.Header("turningid") = regInfo.id

				If fromLms Then
					p1.FirstName = regInfo.firstName
					p1.LastName = regInfo.lastName

					' Use Lms userid or custom id depending on what LMS is selected
					If Not skipUserId Then
						' When skipUserId is set, the userid that came from the LMS is kept.
						p1.Userinfo = regInfo.customId
					End If

					' Overwrites any previous email set by LMS
					p1.Email = regInfo.email
				End If

				p1.IsParticipantLicensed = regInfo.isLicensed
				' Without a server expiration date, the previous value stays.
				If regInfo.expirationDate.HasValue Then p1.Header("licenseexpiration") = regInfo.expirationDate
			Else
				' Clear any participant in LMS, but not in TA.
				p1.IsParticipantLicensed = False
				p1.Header("turningid") = String.Empty
				If fromLms Then
					If Not skipUserId Then p1.Userinfo = String.Empty
					p1.Email = String.Empty
				End If
			End If
		Next
	End Sub

End Module

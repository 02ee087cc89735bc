' Keeps a single messaging window for the whole program and lets callers show, hide and dispose
' it, and write feedback entries into its rich-text history. Every member that needs the window
' calls Create first, so the form is built lazily on first use. Entries are appended by editing
' the RTF text directly and are formatted from the session's participant list.
' GetFeedbackFromSession rebuilds the history by replaying the session's stored feedback through
' AddFeedback, with a flag set so that the replay does not raise NewFeedback.
#Region "Imports"
Imports Lorvonia.TTSessionLibrary

#End Region

Namespace MessagingForm

    Public Module MessagingForm

#Region "Private Variables"

        ''' <summary>
        ''' Shared window instance. It stays Nothing until Create builds it, and goes back to
        ''' Nothing after Dispose so that the next use builds a new form.
        ''' </summary>
        Private oForm As frmMessaging
        ''' <summary>
        ''' True only while GetFeedbackFromSession replays stored entries, so that AddFeedback does
        ''' not treat old entries as unseen.
        ''' </summary>
        Private bReplaying As Boolean
#End Region

#Region "Public Events"

        Public Event NewFeedback()
        Public Event MessagesViewed()

#End Region

#Region "Create & Display"

        Private Sub Create()
            If oForm Is Nothing Then
                oForm = New frmMessaging()
            End If
        End Sub

        ''' <summary>
        ''' InitializeParticipantInfo runs on every display, not only on creation, so each time the
        ''' window is shown it reflects the current session.
        ''' </summary>
        Public Sub Display()
            Create()
            oForm.InitializeParticipantInfo()
            oForm.Show()
            oForm.BringToFront()
        End Sub

        ''' <summary>
        ''' This creates the form if none exists yet, so calling Hide before Display still leaves a
        ''' hidden window in place.
        ''' </summary>
        Public Sub Hide()
            Create()
            oForm.Visible = False
        End Sub

        Public Sub Dispose()
            If oForm IsNot Nothing Then
                oForm.Dispose()
                oForm = Nothing
            End If
        End Sub

#End Region

#Region "Public Functions"

        ''' <summary>
        ''' A non-empty Sender marks an incoming entry from that participant. An empty Sender marks
        ''' an outgoing entry, formatted for the Destination participant. The combo box selection
        ''' picks whether names or user data are shown.
        ''' </summary>
        Public Sub AddFeedback(ByVal Sender As String, ByVal Destination As String, ByVal Message As String)
            Create()
            Dim oDisplay As TTUserFeedback.FeedbackDisplay
            Dim oParticipant As TTParticipant

            'get the name display to show
            Dim sComboBoxSelection As String = CStr(oForm.cboParticipantInformation.SelectedItem)

            'get current time
            Dim CurrentTime As Date = Now

            Dim sContentsRTF As String

            ' This default is kept when the combo box text matches neither localized field,
            ' including when nothing is selected.
            oDisplay = TTUserFeedback.FeedbackDisplay.Name

            If (Sender <> "") Then
                'incoming message

                oParticipant = m_oSession.ParticipantList.Participants(Sender)

                oForm.AddRecipient(Sender, oParticipant)

                Select Case sComboBoxSelection
                    Case My.Resources.Localization.FieldUserName
                        oDisplay = TTUserFeedback.FeedbackDisplay.Name
                    Case My.Resources.Localization.FieldUserData
                        oDisplay = TTUserFeedback.FeedbackDisplay.Data
                End Select

                ' In an anonymous session the participant is dropped, so the entry is formatted
                ' without identity. This also skips the device-id branch below.
                If m_oSession.IsAnonymous Then
                    oParticipant = Nothing
                End If

                sContentsRTF = oForm.txtMsgHistory.Rtf

                ' In VB a string compared equal to Nothing is also true for an empty string, so an
                ' empty history gets this minimal RTF document as a seed.
                If sContentsRTF = Nothing Then
                    sContentsRTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang1036{\fonttbl{\f0\fnil\fcharset0 Tahoma;}} " & " \viewkind4\uc1\pard\f0\fs17\par " & " }" & " "
                End If

                If oParticipant Is Nothing AndAlso Not m_oSession.IsAnonymous Then
                    ' The entry goes three characters before the end. In the seed, which ends in "
                    ' } ", that spot is just before " } ", so the closing brace stays last. A
                    ' sender not found in the participant list is shown by its raw id.
                    sContentsRTF = sContentsRTF.Insert(sContentsRTF.Length - 3, TTUserFeedback.DisplayFeedbackWithDeviceIdRTF(CStr(Sender), oDisplay, CurrentTime, Message))
                Else
                    sContentsRTF = sContentsRTF.Insert(sContentsRTF.Length - 3, TTUserFeedback.DisplayFeedbackRTF(oParticipant, oDisplay, CurrentTime, Message))
                End If

                oForm.txtMsgHistory.Rtf = sContentsRTF
                ' The caret moves to the end and the box scrolls to it, so the newest entry is
                ' visible.
                oForm.txtMsgHistory.SelectionStart = oForm.txtMsgHistory.TextLength
                oForm.txtMsgHistory.SelectionLength = 0
                oForm.txtMsgHistory.ScrollToCaret()
            Else
                'outgoing message

                oParticipant = m_oSession.ParticipantList.Participants(Destination)

                Select Case sComboBoxSelection
                    Case My.Resources.Localization.FieldUserName
                        oDisplay = TTUserFeedback.FeedbackDisplay.Name
                    Case My.Resources.Localization.FieldUserData
                        oDisplay = TTUserFeedback.FeedbackDisplay.Data
                End Select

                sContentsRTF = oForm.txtMsgHistory.Rtf

                If sContentsRTF = Nothing Then
                    sContentsRTF = "{\rtf1\ansi\ansicpg1252\deff0\deflang1036{\fonttbl{\f0\fnil\fcharset0 Tahoma;}} " & " \viewkind4\uc1\pard\f0\fs17\par " & " }" & " "
                End If

                sContentsRTF = sContentsRTF.Insert(sContentsRTF.Length - 3, TTUserFeedback.DisplayMessageRTF(oParticipant, oDisplay, CurrentTime, Message))

                oForm.txtMsgHistory.Rtf = sContentsRTF
                oForm.txtMsgHistory.SelectionStart = oForm.txtMsgHistory.TextLength
                oForm.txtMsgHistory.SelectionLength = 0
                oForm.txtMsgHistory.ScrollToCaret()
            End If

            ' Raised only for new incoming entries while the window is hidden, so it signals
            ' feedback the presenter has not seen.
            If Not (oForm.Visible) AndAlso Sender <> "" AndAlso Not bReplaying Then
                RaiseEvent NewFeedback()
            End If
        End Sub

        Public Sub ClearFeedback()
            Create()
            oForm.txtMsgHistory.Clear()
        End Sub

        ''' <summary>
        ''' Returns False and leaves the history untouched when there is no session. Otherwise it
        ''' clears the history and re-adds every stored entry in order.
        ''' </summary>
        Public Function GetFeedbackFromSession() As Boolean
            Create()
            Dim iCount As Integer

            iCount = 0

            'need to show all messages contained in session.UsreFeedBack here
            If Not (m_oSession Is Nothing) Then


                oForm.txtMsgHistory.Clear()
                Dim sf As TTUserFeedback

                ' The Finally block resets the flag even if an entry throws, so later live
                ' messages can still raise NewFeedback.
                bReplaying = True
                Try
                    For Each sf In m_oSession.UserFeedBack

                        ' Entries with ID "P" are replayed as outgoing, with empty sender and
                        ' destination. Any other non-empty ID is replayed as incoming from that
                        ' ID. Entries with an empty ID are skipped.
                        If sf.ID = "P" Then
                            AddFeedback("", "", sf.Message)

                        ElseIf sf.ID <> "" Then

                            AddFeedback(sf.ID, "", sf.Message)
                            iCount += 1
                        End If

                    Next
                Finally
                    bReplaying = False
                End Try

                Return (True)
            End If

            Return (False)
        End Function

        ''' <summary>
        ''' This does not call Create, so it reports False before the form exists instead of
        ''' building it.
        ''' </summary>
        Public Function FormVisible() As Boolean
            If Not (oForm Is Nothing) Then
                If (oForm.Visible = True) Then
                    Return (True)
                Else
                    Return (False)
                End If
            Else
                Return (False)
            End If
        End Function

        Public Function HasFocus() As Boolean
            If Not (oForm Is Nothing) Then
                If (oForm.ContainsFocus) Then
                    Return (True)
                Else
                    Return (False)
                End If
            Else
                Return (False)
            End If
        End Function

        Public Sub UpdateParticipantInfo()
            If Not (oForm Is Nothing) Then
                oForm.InitializeParticipantInfo()
            End If
        End Sub

        ''' <summary>
        ''' Lets the form, or other code, raise the module's MessagesViewed event, since a module's
        ''' events can only be raised from inside the module.
        ''' </summary>
        Public Sub RaiseMessagesViewedEvent()
            RaiseEvent MessagesViewed()
        End Sub

#End Region

    End Module

End Namespace

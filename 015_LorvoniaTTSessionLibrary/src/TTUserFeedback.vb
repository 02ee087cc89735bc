' Turns feedback and outgoing messages into RTF fragments for a rich text log. Each fragment is a
' bold header holding the time and a localized "from" phrase, followed by the escaped body and a
' blank line. Each shared builder picks a label for the participant from the requested
' FeedbackDisplay and falls back to the device ID when the chosen fields are empty. It then hands
' the label to DisplayMessage, DisplayQuestion or DisplayFeedback, which choose the resource
' wording. MakeRTFSafe escapes all participant-supplied text before it is joined into the RTF.
Imports System.Drawing

Public Class TTUserFeedback

#Region "Enumerations"

    ''' <summary>
    ''' Selects how the sender is labeled in a header. When the chosen field is empty, the builders
    ''' drop back to DEVICE_ID for both the label and the wording.
    ''' </summary>
    Public Enum FeedbackDisplay
        DEVICE_ID
        USER_ID
        NAME
    End Enum
#End Region

#Region "Public Member Variables"
    ''' <summary>
    ''' The field initializer runs per instance, so Time defaults to the moment each object is
    ''' constructed.
    ''' </summary>
    Public Time As DateTime = Now
    Public ID As String = String.Empty
    Public Message As String = String.Empty
#End Region

#Region "Constructors/Destructors"

    ''' <summary>
    ''' Friend, so only code in this assembly can create instances.
    ''' </summary>
    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Builds the header for a message the local user sent. A Nothing participant means the message
    ''' went to everyone, so the "said to all" resource is used and no ID lookup happens.
    ''' </summary>
    Public Shared Function DisplayMessageRTF(participant As TTParticipant, display As FeedbackDisplay, time As DateTime, message As String) As String
        Dim sFrom As String
        If participant Is Nothing Then
            sFrom = My.Resources.Localization.YouSaidToAll
        Else
            Dim sID As String
            ' Label selection. For USER_ID with empty Userinfo, and for NAME with both names
            ' empty, the label becomes AssignedDeviceID and display is switched to DEVICE_ID. The
            ' device-ID wording then matches the label. NAME examples: FirstName "Ann" with
            ' LastName "" gives "Ann"; both set gives "Ann Lee"; only LastName "Lee" gives "Lee".
            Select Case display
                Case FeedbackDisplay.USER_ID
                    If String.IsNullOrEmpty(participant.Userinfo) Then
                        sID = participant.AssignedDeviceID
                        display = FeedbackDisplay.DEVICE_ID
                    Else
                        sID = participant.Userinfo
                    End If
                Case FeedbackDisplay.NAME
                    If String.IsNullOrEmpty(participant.LastName) Then
                        If String.IsNullOrEmpty(participant.FirstName) Then
                            sID = participant.AssignedDeviceID
                            display = FeedbackDisplay.DEVICE_ID
                        Else
                            sID = participant.FirstName
                        End If
                    Else
                        If String.IsNullOrEmpty(participant.FirstName) Then
                            sID = participant.LastName
                        Else
                            sID = participant.FirstName & " " & participant.LastName
                        End If
                    End If
                Case Else
                    sID = participant.AssignedDeviceID
            End Select

            ' The possibly switched display value decides which "you said to" resource wraps the
            ' label.
            sFrom = DisplayMessage(display, sID)
        End If
        ' \b and \b0 bold the header, and \line breaks after it. The trailing "\line \line "
        ' leaves a blank line before the next entry. The time becomes text through VB string
        ' concatenation.
        Return "\b (" & time & ") " & MakeRTFSafe(sFrom) & " \b0 \line " & MakeRTFSafe(message) & "\line \line "
    End Function

    ''' <summary>
    ''' Generates a line for output to a rich text buffer containing user feedback
    ''' </summary>
    ''' <param name="deviceId">The device ID the feedback is from.</param>
    ''' <param name="display">The way to display the name of the feedback from.</param>
    ''' <param name="time">The time at which the feedback was received.</param>
    ''' <param name="feedback">The feedback to display, or null if no response was received to a question.</param>
    ''' <returns>
    ''' Returns a string containing the proper display format for the given values.
    ''' </returns>
    Public Shared Function DisplayFeedbackWithDeviceIdRTF(deviceId As String, display As FeedbackDisplay, time As DateTime, feedback As String) As String
        ' Normalizes a bare "?" or an empty string to Nothing, so the entry is shown as a question
        ' with no body. Example: "?" gives only the header line.
        If feedback IsNot Nothing Then
            If feedback = "?" OrElse feedback = "" Then
                feedback = Nothing
            End If
        End If
        ' The parameter is overwritten here, so this builder always labels the sender with the
        ' device-ID wording, whatever display the caller passes.
        display = FeedbackDisplay.DEVICE_ID
        Dim sFrom As String
        If feedback Is Nothing Then
            sFrom = DisplayQuestion(display, deviceId)
        Else
            sFrom = DisplayFeedback(display, deviceId)
        End If
        Dim sResults As String
        ' A question entry has no body: only the header, then a blank line.
        If feedback Is Nothing Then
            sResults = "\b (" & time & ") " & MakeRTFSafe(sFrom) & " \b0 \line \line "
        Else
            sResults = "\b (" & time & ") " & MakeRTFSafe(sFrom) & " \b0 \line " & MakeRTFSafe(feedback) & "\line \line "
        End If
        Return sResults
    End Function

    ''' <summary>
    ''' Generates a line for output to a rich text buffer containing user feedback
    ''' </summary>
    ''' <param name="participant">The name of the feedback is from.</param>
    ''' <param name="display">The way to display the name of the feedback from.</param>
    ''' <param name="time">The time at which the feedback was received.</param>
    ''' <param name="feedback">The feedback to display, or null if no response was received to a question.</param>
    ''' <returns>
    ''' Returns a string containing the proper display format for the given values.
    ''' </returns>
    Public Shared Function DisplayFeedbackRTF(participant As TTParticipant, display As FeedbackDisplay, time As DateTime, feedback As String) As String
        ' Same normalization as above: "?" and "" both mean "no response", which selects the
        ' question wording.
        If feedback IsNot Nothing Then
            If feedback = "?" OrElse feedback = "" Then
                feedback = Nothing
            End If
        End If

        Dim sFrom As String
        ' A Nothing participant is shown anonymously. The phrase depends only on whether there is
        ' a body.
        If participant Is Nothing Then
            If feedback Is Nothing Then
                sFrom = My.Resources.Localization.AnonymousHasQuestion
            Else
                sFrom = My.Resources.Localization.AnonymousSays
            End If
        Else
            Dim sID As String
            ' Uses the same fallback rules as DisplayMessageRTF. Switching display to DEVICE_ID
            ' here makes DisplayQuestion and DisplayFeedback pick the device wording.
            Select Case display
                Case FeedbackDisplay.USER_ID
                    If String.IsNullOrEmpty(participant.Userinfo) Then
                        sID = participant.AssignedDeviceID
                        display = FeedbackDisplay.DEVICE_ID
                    Else
                        sID = participant.Userinfo
                    End If
                Case FeedbackDisplay.NAME
                    If String.IsNullOrEmpty(participant.LastName) Then
                        If String.IsNullOrEmpty(participant.FirstName) Then
                            sID = participant.AssignedDeviceID
                            display = FeedbackDisplay.DEVICE_ID
                        Else
                            sID = participant.FirstName
                        End If
                    Else
                        If String.IsNullOrEmpty(participant.FirstName) Then
                            sID = participant.LastName
                        Else
                            sID = participant.FirstName & " " & participant.LastName
                        End If
                    End If
                Case Else
                    sID = participant.AssignedDeviceID
            End Select

            ' Chooses the "has a question" or "says" phrasing, using the label chosen above.
            If feedback Is Nothing Then
                sFrom = DisplayQuestion(display, sID)
            Else
                sFrom = DisplayFeedback(display, sID)
            End If
        End If

        Dim sResults As String
        If feedback Is Nothing Then
            sResults = "\b (" & time & ") " & MakeRTFSafe(sFrom) & " \b0 \line \line "
        Else
            sResults = "\b (" & time & ") " & MakeRTFSafe(sFrom) & " \b0 \line " & MakeRTFSafe(feedback) & "\line \line "
        End If
        Return sResults
    End Function

    ''' <summary>
    ''' Backslashes are escaped first so the backslashes added for braces are not doubled. Example:
    ''' a{b}\c becomes a\{b\}\\c. vbCrLf is replaced before vbLf so each CR-LF pair becomes a single
    ''' \line.
    ''' </summary>
    Private Shared Function MakeRTFSafe(message As String) As String
        Return Replace(Replace(Replace(Replace(Replace(message, "\", "\\"), "{", "\{"), "}", "\}"), vbCrLf, "\line "), vbLf, "\line ")
    End Function

    ''' <summary>
    ''' USER_ID and NAME share the "X" wording. DEVICE_ID, and any other value, gets the
    ''' device-specific wording.
    ''' </summary>
    Private Shared Function DisplayMessage(display As FeedbackDisplay, value As String) As String
        Select Case display
            Case FeedbackDisplay.DEVICE_ID
                Return Common.DisplayString(My.Resources.Localization.YouSaidToDeviceX, value)
            Case FeedbackDisplay.USER_ID
                Return Common.DisplayString(My.Resources.Localization.YouSaidToX, value)
            Case FeedbackDisplay.NAME
                Return Common.DisplayString(My.Resources.Localization.YouSaidToX, value)
        End Select
        Return Common.DisplayString(My.Resources.Localization.YouSaidToDeviceX, value)
    End Function

    ''' <summary>
    ''' Same mapping as DisplayMessage, but with the "has a question" resources.
    ''' </summary>
    Private Shared Function DisplayQuestion(display As FeedbackDisplay, value As String) As String
        Select Case display
            Case FeedbackDisplay.DEVICE_ID
                Return Common.DisplayString(My.Resources.Localization.DeviceIdQuestion, value)
            Case FeedbackDisplay.USER_ID
                Return Common.DisplayString(My.Resources.Localization.XHasQuestion, value)
            Case FeedbackDisplay.NAME
                Return Common.DisplayString(My.Resources.Localization.XHasQuestion, value)
        End Select
        Return Common.DisplayString(My.Resources.Localization.DeviceIdQuestion, value)
    End Function

    ''' <summary>
    ''' Same mapping again, but with the "says" resources. It is used when a feedback body is
    ''' present.
    ''' </summary>
    Private Shared Function DisplayFeedback(display As FeedbackDisplay, value As String) As String
        Select Case display
            Case FeedbackDisplay.DEVICE_ID
                Return Common.DisplayString(My.Resources.Localization.DeviceIdSays, value)
            Case FeedbackDisplay.USER_ID
                Return Common.DisplayString(My.Resources.Localization.XSays, value)
            Case FeedbackDisplay.NAME
                Return Common.DisplayString(My.Resources.Localization.XSays, value)
        End Select
        Return Common.DisplayString(My.Resources.Localization.DeviceIdSays, value)
    End Function

#End Region
End Class

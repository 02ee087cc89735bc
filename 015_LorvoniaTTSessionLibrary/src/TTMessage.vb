' Wraps one chat or event message with its type, text, optional source and recipient device IDs
' and a timestamp, and turns it into localized display text or an XML "message" element. The
' constructor fixes the type and text, which are then read-only; only TimeStamp can be changed
' afterwards. CreateFromLegacy maps older ID-plus-text messages onto the typed form. The three
' GetDescription overloads build on each other: the list overload looks up participants and
' delegates to the participant overload, which falls back to the ID-only overload when no name is
' known.
Imports Newtonsoft.Json

Public Class TTMessage
  ''' <summary>
  ''' Values from 100 up (and NONE) are not handled by any Case in GetDescription, so their
  ''' description is simply the raw Text.
  ''' </summary>
  Public Enum MessageType
    NONE = 0
    'Both sides
    PRESENTER_TO_ALL = 1   '1 Presenter to all
    'Presenter side
    PRESENTER_TO_INDIVIDUAL = 2   '2 Presenter to individual
    INDIVIDUAL_TO_ALL = 3   '3 Individual to all
    'Individual side
    INDIVIDUAL_TO_PRESENTER = 4   '4 Individual to presenter
    'Remote app only
    EVENTS = 100  '100 Events
    APPLICATION_EXIT_EVENT = 101  '101 - App close/exit
    APPLICATION_RETURN_EVENT = 102 '102 - App opened/returned
    JOIN_EVENT = 103   '103 - Join
    LEAVE_EVENT = 104   '104 - Leave
    'Message Client only
    SESSION_EVENTS = 200
  End Enum

  ''' <summary>
  ''' After construction this is never Nothing, because empty or null input is stored as
  ''' String.Empty.
  ''' </summary>
  Private _text As String
  ''' <summary>
  ''' Stays Nothing when no ID was passed, so SourceDeviceID can return Nothing rather than an empty
  ''' string.
  ''' </summary>
  Private _sourceDeviceID As String
  Private _recipientDeviceID As String
  Private _type As MessageType

  Public Property TimeStamp As DateTime
  Public ReadOnly Property Type As MessageType
    Get
      Return _type
    End Get
  End Property
  Public ReadOnly Property SourceDeviceID As String
    Get
      Return _sourceDeviceID
    End Get
  End Property
  Public ReadOnly Property RecipientDeviceID As String
    Get
      Return _recipientDeviceID
    End Get
  End Property
  Public ReadOnly Property Text As String
    Get
      Return _text
    End Get
  End Property

  ''' <summary>
  ''' TimeStamp is set to the local time at creation; callers that restore stored messages overwrite
  ''' it afterwards, as CreateFromLegacy does.
  ''' </summary>
  Public Sub New(type As MessageType, text As String, Optional sourceDeviceID As String = "", Optional recipientDeviceID As String = "")
    _type = type
    If Not String.IsNullOrEmpty(text) Then
      _text = text
    Else
      _text = String.Empty
    End If
    If Not String.IsNullOrEmpty(sourceDeviceID) Then
      ' Only non-empty IDs go through LTrimZeros; empty ones leave the field unset.
      _sourceDeviceID = LTrimZeros(sourceDeviceID)
    End If
    If Not String.IsNullOrEmpty(recipientDeviceID) Then
      _recipientDeviceID = LTrimZeros(recipientDeviceID)
    End If
    Me.TimeStamp = Now()
  End Sub

  ''' <summary>
  ''' Convert legacy message into strongly typed message
  ''' </summary>
  Public Shared Function CreateFromLegacy(time As DateTime, message As String, deviceID As String) As TTMessage
    'Handles both saved messages from legacy versions as well as legacy realtime messagges
    'Responses from realtime messages can be 1, "", or "P" - represents everybody except you
    If String.IsNullOrEmpty(message) Then message = String.Empty
    Dim result As TTMessage
    ' An empty ID and the marker "P" both produce a presenter broadcast with no device IDs; any
    ' other value is treated as a participant's device sending to the presenter.
    If String.IsNullOrEmpty(deviceID) Then
      result = New TTMessage(MessageType.PRESENTER_TO_ALL, message)
    ElseIf deviceID = "P" Then
      'These are messages from the saved results file
      result = New TTMessage(MessageType.PRESENTER_TO_ALL, message)
    Else
      ' For example, ID "7" with text "Hi" gives INDIVIDUAL_TO_PRESENTER with source "7" passed
      ' through LTrimZeros.
      result = New TTMessage(MessageType.INDIVIDUAL_TO_PRESENTER, message, LTrimZeros(deviceID))
    End If
    ' Replaces the creation time set by the constructor with the time given by the caller.
    result.TimeStamp = time
    Return result
  End Function

  ''' <summary>
  ''' Builds the text from the localized resource templates through DisplayString, naming
  ''' participants only by device ID.
  ''' </summary>
  Public Function GetDescription() As String
    Dim result As String = String.Empty
    Select Case Me.Type
      Case MessageType.PRESENTER_TO_ALL
        result = DisplayString(My.Resources.Localization.PresenterToAllMessage, _text)
      Case MessageType.PRESENTER_TO_INDIVIDUAL
        result = DisplayString(My.Resources.Localization.PresenterToIndividualMessage,
          DisplayString(My.Resources.Localization.ParticipantDeviceID, _recipientDeviceID), _text)
      Case MessageType.INDIVIDUAL_TO_ALL
        result = DisplayString(My.Resources.Localization.IndividualToAllMessage,
          DisplayString(My.Resources.Localization.ParticipantDeviceID, _sourceDeviceID), _text)
      Case MessageType.INDIVIDUAL_TO_PRESENTER
        ' A participant message with no text is shown with the XHasQuestion template instead of
        ' the empty message.
        If String.IsNullOrEmpty(_text) Then
          result = DisplayString(My.Resources.Localization.XHasQuestion, DisplayString(My.Resources.Localization.ParticipantDeviceID, _sourceDeviceID))
        Else
          result = DisplayString(My.Resources.Localization.IndividualToPresenterMessage,
          DisplayString(My.Resources.Localization.ParticipantDeviceID, _sourceDeviceID), _text)
        End If
      Case Else
        'Events handled on a case-by-case basis 
        result = Me.Text
    End Select
    Return result
  End Function

  ''' <summary>
  ''' Uses the participant's name together with the device ID; with no participant or no name it
  ''' returns the ID-only description.
  ''' </summary>
  Public Function GetDescription(participant As TTParticipant) As String
    Dim result As String
    Dim sDisplayName As String = String.Empty
    If Not participant Is Nothing Then
      ' For example, LastName "Ng" and FirstName "Ana" give "Ng, Ana"; if only one is set, that
      ' one is used alone.
      If Not String.IsNullOrEmpty(participant.LastName) AndAlso Not String.IsNullOrEmpty(participant.FirstName) Then
        sDisplayName = participant.LastName & ", " & participant.FirstName
      ElseIf Not String.IsNullOrEmpty(participant.LastName) Then
        sDisplayName = participant.LastName
      ElseIf Not String.IsNullOrEmpty(participant.FirstName) Then
        sDisplayName = participant.FirstName
      End If
    End If
    If String.IsNullOrEmpty(sDisplayName) Then
      result = Me.GetDescription
    Else
      Dim sText As String = String.Empty
      Select Case Me.Type
        Case MessageType.PRESENTER_TO_ALL
          sText = DisplayString(My.Resources.Localization.PresenterToAllMessage, _text)
        Case MessageType.PRESENTER_TO_INDIVIDUAL
          ' For a message to one participant, the given participant's name is paired with the
          ' recipient ID, so callers must pass the recipient here, not the sender.
          sText = DisplayString(My.Resources.Localization.PresenterToIndividualMessage,
            DisplayString(My.Resources.Localization.ParticipantNameAndID, sDisplayName, _recipientDeviceID), _text)
        Case MessageType.INDIVIDUAL_TO_ALL
          sText = DisplayString(My.Resources.Localization.IndividualToAllMessage,
            DisplayString(My.Resources.Localization.ParticipantNameAndID, sDisplayName, _sourceDeviceID), _text)
        Case MessageType.INDIVIDUAL_TO_PRESENTER
          If String.IsNullOrEmpty(_text) Then
            sText = DisplayString(My.Resources.Localization.XHasQuestion, DisplayString(My.Resources.Localization.ParticipantNameAndID, sDisplayName, _sourceDeviceID))
          Else
            sText = DisplayString(My.Resources.Localization.IndividualToPresenterMessage,
              DisplayString(My.Resources.Localization.ParticipantNameAndID, sDisplayName, _sourceDeviceID), _text)
          End If
        Case Else
          'Events handled on a case-by-case basis 
          sText = Me.Text
      End Select
      result = sText
    End If
    Return result
  End Function

  ''' <summary>
  ''' Resolves the participants from the list by device ID and picks the one matching the message
  ''' direction: the recipient for presenter-to-individual messages, the source otherwise.
  ''' </summary>
  Public Function GetDescription(participantList As TTParticipantList)
    Dim result As String
    If participantList Is Nothing Then
      result = Me.GetDescription
    Else
      Dim sText As String = String.Empty
      Dim oParticipant As TTParticipant = Nothing
      Dim oRecipient As TTParticipant = Nothing
      If Not String.IsNullOrEmpty(Me.RecipientDeviceID) Then
        ' A lookup that yields Nothing makes that case fall back to the ID-only description below.
        oRecipient = participantList.Participants(Me.RecipientDeviceID)
      End If
      If Not String.IsNullOrEmpty(Me.SourceDeviceID) Then
        oParticipant = participantList.Participants(Me.SourceDeviceID)
      End If
      Select Case Me.Type
        Case MessageType.PRESENTER_TO_ALL
          sText = DisplayString(My.Resources.Localization.PresenterToAllMessage, _text)
        Case MessageType.PRESENTER_TO_INDIVIDUAL
          If Not oRecipient Is Nothing Then
            sText = Me.GetDescription(oRecipient)
          Else
            sText = Me.GetDescription
          End If
        Case MessageType.INDIVIDUAL_TO_ALL
          If Not oParticipant Is Nothing Then
            sText = Me.GetDescription(oParticipant)
          Else
            sText = Me.GetDescription
          End If
        Case MessageType.INDIVIDUAL_TO_PRESENTER
          If Not oParticipant Is Nothing Then
            sText = Me.GetDescription(oParticipant)
          Else
            sText = Me.GetDescription
          End If
        Case Else
          'Events handled on a case-by-case basis 
          sText = Me.Text
      End Select
      result = sText
    End If
    Return result
  End Function

  ''' <summary>
  ''' Device IDs and text go through ConditionalNode, while type and time go through SimpleNode.
  ''' </summary>
  Public Sub Save(ByRef xWriter As Xml.XmlWriter)
    xWriter.WriteStartElement("message")
    SimpleNode(xWriter, "messagetype", Type)
    ConditionalNode(xWriter, "sourcedeviceid", SourceDeviceID)
    ConditionalNode(xWriter, "recipientdeviceid", RecipientDeviceID)
    ConditionalNode(xWriter, "text", _text)
    SimpleNode(xWriter, "time", WriteXMLDate(TimeStamp))
    xWriter.WriteEndElement()
  End Sub

  ''' <summary>
  ''' Escapes the characters that have special meaning in RTF and turns line breaks into \line.
  ''' </summary>
  Private Shared Function MakeRTFSafe(message As String) As String
    ' Backslashes are doubled first, so the backslashes added for braces are not doubled again,
    ' and CRLF is replaced before a lone LF so that each Windows line break becomes a single
    ' \line; for example "a{b}" becomes "a\{b\}".
    message = Replace(Replace(Replace(Replace(Replace(message, "\", "\\"), "{", "\{"), "}", "\}"), vbCrLf, "\line "), vbLf, "\line ")
    Return message
  End Function

End Class

''' <summary>
''' Base event holding a raw type string and a GeneralType classification, which defaults to General
''' and which subclasses override to name their kind. The constants are the string values used for
''' type, as BundleAckMessage does with ACK. Several constants differ from their names:
''' PARTICIPANT_CONNECTED is PARTICIPANT_CONNECTED_TO_SESSION, and PARTICIPANT_RESPONSE is RESPONSE.
''' MessageType runs 0 to 5 from General to ParticipantFeedbackMessage, then jumps to 1000 and 1001,
''' so its values are not contiguous.
''' </summary>
Class TurningCommEvent

    Public Const PARTICIPANT_JOIN_SESSION As String = "PARTICIPANT_JOIN_SESSION"
    Public Const PARTICIPANT_LEFT_SESSION As String = "PARTICIPANT_LEFT_SESSION"
    Public Const PARTICIPANT_LOST_FOCUS As String = "PARTICIPANT_LOST_FOCUS"
    Public Const PARTICIPANT_GAINED_FOCUS As String = "PARTICIPANT_GAINED_FOCUS"
    Public Const PARTICIPANT_CONNECTED As String = "PARTICIPANT_CONNECTED_TO_SESSION"
    Public Const PARTICIPANT_DISCONNECT As String = "DISCONNECT"
    Public Const PARTICIPANT_RECOVERY As String = "PARTICIPANT_RECOVERY"
    Public Const PARTICIPANT_RESPONSE As String = "RESPONSE"
    Public Const PARTICIPANT_CLEAR_RESPONSE As String = "RESPONSE_CLEAR"
    Public Const PARTICIPANT_MESSAGE As String = "PARTICIPANT_MESSAGE"
    Public Const FEEDBACK_MESSAGE As String = "FEEDBACK_MESSAGE"
    Public Const QUEUE_CLEAR As String = "QUEUE_CLEAR"
    Public Const PARAM_RESPONSE As String = "PARAM_RESPONSE"
    Public Const SELF_PACED_RESPONSE As String = "SELF_PACED_RESPONSE"
    Public Const SOCKET_OPEN As String = "SOCKET_OPEN"
    Public Const SOCKET_DENIED As String = "SOCKET_DENIED"
    Public Const ACK As String = "ACK"


    Public type As String
    Public Overridable ReadOnly Property GeneralType() As MessageType
        Get
            Return MessageType.General
        End Get
    End Property


    Public Enum MessageType
        General
        ParticipantEventMessage
        ResponseEventMessage
        ClearResponseEventMessage
        ParticipantMessageMessage
        ParticipantFeedbackMessage
        Parameter = 1000
        SelfPacedResponse = 1001
    End Enum


End Class

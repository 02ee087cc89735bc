' Converts incoming JSON event messages into typed event objects for Json.NET. ReadJson loads the
' object, picks a subclass of TurningCommEvent from its type field, and then lets the serializer
' fill that instance's members from the same JSON. A message without a type field, or one that
' fails to load or populate, yields Nothing. Failures are reported through ErrorLogEvent instead
' of being thrown.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Class TurningJSONConverter
    Inherits JsonConverter

    Delegate Sub ErrorLogEventEventHandler(message As String, body As String)
    Event ErrorLogEvent As ErrorLogEventEventHandler

    ''' <summary>
    ''' Accepts TurningCommEvent and every type derived from it, so requests for a specific subclass
    ''' also pass through this converter.
    ''' </summary>
    Public Overrides Function CanConvert(objectType As Type) As [Boolean]
        Return GetType(TurningCommEvent).IsAssignableFrom(objectType)
    End Function

    Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As Object, serializer As JsonSerializer) As Object
        Try
            Dim jsonOBJ As JObject = JObject.Load(reader)

            ' Only a message that has a type field is dispatched, and the subclass depends on that
            ' string alone, not on objectType.
            If jsonOBJ("type") IsNot Nothing Then
                Dim eventOBJ As TurningCommEvent = Nothing

                ' Several participant state changes share ParticipantEventMessage, and an unknown
                ' type falls back to the base TurningCommEvent instead of failing.
                Select Case CType(jsonOBJ("type"), String)
                    Case "PARTICIPANT_CONNECTED_TO_SESSION"
                        eventOBJ = New ParticipantConnectedMessage
                        Exit Select
                    Case "PARTICIPANT_LEFT_SESSION", "PARTICIPANT_GAINED_FOCUS", "PARTICIPANT_JOIN_SESSION", "PARTICIPANT_LOST_FOCUS", "DISCONNECT", "PARTICIPANT_RECOVERY"
                        eventOBJ = New ParticipantEventMessage()
                        Exit Select
                    Case "RESPONSE"
                        eventOBJ = New ParticipantResponse()
                        Exit Select
                    Case "RESPONSE_CLEAR"
                        eventOBJ = New ParticipantClearResponse()
                        Exit Select
                    Case "FEEDBACK_MESSAGE"
                        eventOBJ = New ParticipantFeedback()
                        Exit Select
                    Case "PARTICIPANT_MESSAGE"
                        eventOBJ = New ParticipantMessageMessage()
                        Exit Select
                    Case "PARAM_RESPONSE"
                        eventOBJ = New ParameterResponse()
                        Exit Select
                    Case "SELF_PACED_RESPONSE"
                        eventOBJ = New SelfPacedResponseMessage()
                        Exit Select
                    Case "ACK"
                        eventOBJ = New BundleAckEvent()
                    Case Else
                        eventOBJ = New TurningCommEvent()
                        Exit Select
                End Select

                ' Populate reads through a new reader over the loaded JObject, because
                ' JObject.Load has already consumed the original reader.
                serializer.Populate(jsonOBJ.CreateReader, eventOBJ)
                Return eventOBJ
            End If

            Return Nothing
        Catch ex As Exception
            RaiseEvent ErrorLogEvent("Exception: " & ex.Message, ex.StackTrace)

            Return Nothing
        End Try
    End Function

    Public Overrides Sub WriteJson(writer As JsonWriter, value As Object, serializer As JsonSerializer)
        Throw New NotImplementedException()
    End Sub
End Class

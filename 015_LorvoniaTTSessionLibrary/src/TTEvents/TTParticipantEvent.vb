' Defines the shared base for participant events. It covers the event kinds, a repeatable sort
' order, the participant's display name, and a factory that rebuilds the matching event class from
' a stored type, device ID and positional parameter list. Create picks the subclass by enum value
' and pads or trims the parameters to what each constructor takes. It then overwrites the
' timestamp with the stored one. Subclasses supply the description and XML output, and
' CreateEventMessage yields Nothing unless overridden.
Namespace TTEvents

    Public MustInherit Class TTParticipantEvent
        Implements ITTEvent

        ''' <summary>
        ''' The numeric values matter. Create maps stored numbers to kinds through them, and the
        ''' comparer sorts by them, so renumbering changes both. Values from 100 upward hold the
        ''' test kinds, and any number not listed here falls to UnknownParticipantEvent.
        ''' </summary>
        Public Enum ParticipantEventType
            LEGACY = 0
            JOINED_SESSION = 1
            REJOINED_SESSION = 2
            REENTERED_APPLICATION = 3
            EXITED_SESSION = 4
            EXITED_APPLICATION = 5
            JOINED_TEST = 100
            ENTERED_TEST = 101
            SUBMITTED_TEST = 102
            CLEARED_TEST = 103
            RECOVERED_TEST = 104
        End Enum

        ''' <summary>
        ''' Imposes an order that is fully determined for events sharing a timestamp, so sorting the
        ''' same list twice gives the same result.
        ''' </summary>
        Public Class TTParticipantEventComparer
            Implements IComparer(Of TTParticipantEvent)

            Public Function Compare(x As TTParticipantEvent, y As TTParticipantEvent) As Integer Implements System.Collections.Generic.IComparer(Of TTParticipantEvent).Compare

                ' The timestamp decides first. When it ties, the enum value decides, so at the
                ' same instant JOINED_SESSION (1) sorts before EXITED_SESSION (4), and both sort
                ' before JOINED_TEST (100).
                Dim DateComparison As Integer = Date.Compare(x.TimeStamp, y.TimeStamp)

                If DateComparison <> 0 Then Return DateComparison

                If x.EventType > y.EventType Then Return 1
                If x.EventType < y.EventType Then Return -1

                ' String.Compare is culture-sensitive here and ranks Nothing below any string, so
                ' among ties an event without a device ID comes first.
                Dim DeviceIDComparison As Integer = String.Compare(x.DeviceID, y.DeviceID)

                If DeviceIDComparison <> 0 Then Return DeviceIDComparison

                ' The description is the last tiebreak. Events equal on time, kind, device ID and
                ' description compare as 0.
                Return String.Compare(x.GetDescription, y.GetDescription)

            End Function

        End Class

        Public Property TimeStamp As Date Implements ITTEvent.TimeStamp

        Public Property EventType As ParticipantEventType

        Public Property DeviceID As String

        Public Property FirstName As String

        Public Property LastName As String

        ' this class will always have a display name for a participant as long as as there is a device id
        Public ReadOnly Property ParticipantName As String

            Get
                ' Builds "Last, First" only when both parts are non-empty, so LastName L and
                ' FirstName F give "L, F". With one part missing it returns the other alone, and
                ' with neither it returns an empty string.
                If Not String.IsNullOrEmpty(LastName) AndAlso Not String.IsNullOrEmpty(FirstName) Then

                    Return LastName & ", " & FirstName

                ElseIf Not String.IsNullOrEmpty(LastName) Then

                    Return LastName

                ElseIf Not String.IsNullOrEmpty(FirstName) Then

                    Return FirstName

                Else

                    Return String.Empty

                End If
            End Get

        End Property

        ''' <summary>
        ''' Chooses the device-ID-only template when ParticipantName is empty and the name-and-ID
        ''' template otherwise. Either way the device ID is included.
        ''' </summary>
        Protected Function GetDisplayName() As String

            If String.IsNullOrEmpty(ParticipantName) Then

                Return DisplayString(My.Resources.Localization.ParticipantDeviceID, DeviceID)

            End If

            Return DisplayString(My.Resources.Localization.ParticipantNameAndID, ParticipantName, DeviceID)

        End Function

        ''' <summary>
        ''' Rebuilds an event from stored pieces. parametersList may be Nothing or shorter than
        ''' expected, and every branch handles that by supplying empty strings instead of indexing
        ''' past the end.
        ''' </summary>
        Public Shared Function Create(eventType As ParticipantEventType, deviceID As String, parametersList As List(Of String), timeStamp As Date) As ITTEvent

            Dim ParticipantEvent As ITTEvent

            Select Case eventType

                Case ParticipantEventType.LEGACY

                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then

                        ParticipantEvent = New LegacyParticipantEvent(deviceID, parametersList(0))

                    Else

                        ParticipantEvent = New LegacyParticipantEvent(deviceID, "")

                    End If

                Case ParticipantEventType.JOINED_SESSION

                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then

                        ' One or two values are padded with empty strings, and more than three are
                        ' cut to the first three. For example, [a, b] becomes (deviceID, a, b,
                        ' "").
                        Select Case parametersList.Count

                            Case 1
                                ParticipantEvent = New JoinedSessionEvent(deviceID, parametersList(0), "", "")

                            Case 2
                                ParticipantEvent = New JoinedSessionEvent(deviceID, parametersList(0), parametersList(1), "")

                            Case Else
                                ParticipantEvent = New JoinedSessionEvent(deviceID, parametersList(0), parametersList(1), parametersList(2))

                        End Select

                    Else

                        ParticipantEvent = New JoinedSessionEvent(deviceID, "", "", "")

                    End If

                Case ParticipantEventType.REJOINED_SESSION

                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then

                        ' Uses the same padding and trimming as JOINED_SESSION, so both kinds
                        ' accept the same parameter layouts.
                        Select Case parametersList.Count

                            Case 1
                                ParticipantEvent = New RejoinedSessionEvent(deviceID, parametersList(0), "", "")

                            Case 2
                                ParticipantEvent = New RejoinedSessionEvent(deviceID, parametersList(0), parametersList(1), "")

                            Case Else
                                ParticipantEvent = New RejoinedSessionEvent(deviceID, parametersList(0), parametersList(1), parametersList(2))

                        End Select

                    Else

                        ParticipantEvent = New RejoinedSessionEvent(deviceID, "", "", "")

                    End If

                ' These kinds take no parameters, so any stored ones are ignored when rebuilding
                ' them.
                Case ParticipantEventType.REENTERED_APPLICATION

                    ParticipantEvent = New ReenteredApplicationEvent(deviceID)

                Case ParticipantEventType.EXITED_SESSION

                    ParticipantEvent = New ExitedSessionEvent(deviceID)

                Case ParticipantEventType.EXITED_APPLICATION

                    ParticipantEvent = New ExitedApplicationEvent(deviceID)

                Case ParticipantEventType.JOINED_TEST

                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then

                        ParticipantEvent = New JoinedTestEvent(deviceID, parametersList(0))

                    Else

                        ParticipantEvent = New JoinedTestEvent(deviceID, "")

                    End If

                Case ParticipantEventType.ENTERED_TEST

                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then

                        ParticipantEvent = New EnteredTestEvent(deviceID, parametersList(0))

                    Else

                        ParticipantEvent = New EnteredTestEvent(deviceID, "")

                    End If

                Case ParticipantEventType.SUBMITTED_TEST

                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then

                        ParticipantEvent = New SubmittedTestEvent(deviceID, parametersList(0))

                    Else

                        ParticipantEvent = New SubmittedTestEvent(deviceID, "")

                    End If

                Case ParticipantEventType.CLEARED_TEST

                    ParticipantEvent = New ClearedTestEvent(deviceID)

                Case ParticipantEventType.RECOVERED_TEST

                    ParticipantEvent = New RecoveredTestEvent(deviceID)

                Case Else

                    ' Unlisted values are handed the raw type, parameter list and timestamp, so
                    ' none of the input is dropped.
                    ParticipantEvent = New UnknownParticipantEvent(eventType, deviceID, parametersList, timeStamp)

            End Select

            ' Assigned after construction so that every branch ends with the stored timestamp,
            ' whatever the constructor itself set.
            ParticipantEvent.TimeStamp = timeStamp

            Return ParticipantEvent

        End Function

        ''' <summary>
        ''' The base version produces no message. Callers must allow for Nothing unless a subclass
        ''' overrides this.
        ''' </summary>
        Public Overridable Function CreateEventMessage() As TTMessage Implements ITTEvent.CreateEventMessage

            Return Nothing

        End Function

        Public MustOverride Function GetDescription() As String Implements ITTEvent.GetDescription

        Public MustOverride Sub Save(ByRef xWriter As System.Xml.XmlWriter) Implements ITTEvent.Save

    End Class

End Namespace

' Provides the abstract base for session events and the factory that turns an event-type code plus
' a list of string parameters into a concrete event object. Create picks the subclass and takes
' each constructor argument from the list by position, falling back to a default when the list is
' Nothing or too short. It then stamps the given time on the result. Subclasses supply the XML
' output (Save) and a text description (GetDescription). The nested comparer uses that
' description, together with TimeStamp and EventType, to sort events.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Xml
Imports Lorvonia.TTSessionLibrary.TTEvents
Imports Lorvonia.TT.Interop

Namespace TTEvents

    Public MustInherit Class TTSessionEvent
        Implements ITTEvent

        ''' <summary>
        ''' The codes are grouped by hundreds: slideshow 1–2, slide polling 100s, question polling
        ''' 200s, test 300s, attendance 400s, errors from 10001. The comparer sorts events with
        ''' equal time stamps by these numeric values.
        ''' </summary>
        Public Enum SessionEventType
            LEGACY = 0
            SLIDESHOW_STARTED = 1
            SLIDESHOW_ENDED = 2
            SLIDE_POLLING_OPENED = 100
            SLIDE_REPOLLING_OPENED = 101
            SLIDE_POLLING_CLOSED = 102
            SLIDE_VIEWED = 103
            QUESTION_POLLING_OPENED = 200
            QUESTION_REPOLLING_OPENED = 201
            QUESTION_POLLING_CLOSED = 202
            QUESTION_REMOVED = 203
            ACCEPTING_TEST_LOGINS = 300
            TEST_STARTED = 301
            TEST_ENDED = 302
            ATTENDANCE_OPEN = 400
            ATTENDANCE_CLOSED = 401
            ' Errors
            BAD_DEVICEID = 10001
            BAD_FEEDBACK = 10002
            BAD_RESPONSE = 10003
            BAD_USER_INFO = 10004
        End Enum

        Private _TimeStamp As Date
        Public Property TimeStamp As Date Implements ITTEvent.TimeStamp
            Get
                Return _TimeStamp
            End Get
            Set(value As Date)
                _TimeStamp = value
            End Set
        End Property

        Private _EventType As SessionEventType
        ''' <summary>
        ''' This property is not part of ITTEvent; the comparer reads it as its second sort key.
        ''' </summary>
        Public Property EventType As SessionEventType
            Get
                Return _EventType
            End Get
            Set(value As SessionEventType)
                _EventType = value
            End Set
        End Property

        ''' <summary>
        ''' At this base level the interface method returns Nothing, so any caller going through
        ''' ITTEvent must allow for a Nothing message.
        ''' </summary>
        Public Function CreateEventMessage() As TTMessage Implements ITTEvent.CreateEventMessage
            Return Nothing
        End Function

        ''' <summary>
        ''' The parameters list may be Nothing or empty; every branch checks for both before
        ''' indexing, so no branch reads past the end. Elements after the ones a branch uses are
        ''' ignored.
        ''' </summary>
        Public Shared Function Create(eventType As TTSessionEvent.SessionEventType, parametersList As List(Of String), timeStamp As Date) As ITTEvent

            Dim newEvent As ITTEvent

            Select Case eventType
                Case SessionEventType.LEGACY
                    ' For the string-argument cases the first element is passed unchanged, and a
                    ' missing list gives an empty string.
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New LegacySessionEvent(parametersList(0))
                    Else
                        newEvent = New LegacySessionEvent("")
                    End If


                Case SessionEventType.SLIDESHOW_STARTED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New SlideShowStartedEvent(parametersList(0))
                    Else
                        newEvent = New SlideShowStartedEvent("")
                    End If

                Case SessionEventType.SLIDESHOW_ENDED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New SlideShowEndedEvent(parametersList(0))
                    Else
                        newEvent = New SlideShowEndedEvent("")
                    End If

                Case SessionEventType.SLIDE_POLLING_OPENED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        ' CType from String to Integer uses Visual Basic conversion: "7" gives 7,
                        ' and text that is not numeric throws InvalidCastException, which is not
                        ' caught here. A missing list gives -1 in every index-based case.
                        newEvent = New SlidePollingOpenedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New SlidePollingOpenedEvent(-1)
                    End If

                Case SessionEventType.SLIDE_REPOLLING_OPENED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New SlideRepollingOpenedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New SlideRepollingOpenedEvent(-1)
                    End If

                Case SessionEventType.SLIDE_POLLING_CLOSED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New SlidePollingClosedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New SlidePollingClosedEvent(-1)
                    End If

                Case SessionEventType.SLIDE_VIEWED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New SlideViewedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New SlideViewedEvent(-1)
                    End If

                Case SessionEventType.QUESTION_POLLING_OPENED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New QuestionPollingOpenedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New QuestionPollingOpenedEvent(-1)
                    End If

                Case SessionEventType.QUESTION_REPOLLING_OPENED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New QuestionRepollingOpenedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New QuestionRepollingOpenedEvent(-1)
                    End If

                ' Case order does not matter here, because each enum value matches exactly one
                ' case.
                Case SessionEventType.QUESTION_REMOVED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New QuestionRemovedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New QuestionRemovedEvent(-1)
                    End If

                Case SessionEventType.QUESTION_POLLING_CLOSED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New QuestionPollingClosedEvent(CType(parametersList(0), Integer))
                    Else
                        newEvent = New QuestionPollingClosedEvent(-1)
                    End If

                Case SessionEventType.ACCEPTING_TEST_LOGINS
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New AcceptingTestLoginsEvent(parametersList(0))
                    Else
                        newEvent = New AcceptingTestLoginsEvent("")
                    End If

                Case SessionEventType.TEST_STARTED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New TestStartedEvent(parametersList(0))
                    Else
                        newEvent = New TestStartedEvent("")
                    End If

                Case SessionEventType.TEST_ENDED
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New TestEndedEvent(parametersList(0))
                    Else
                        newEvent = New TestEndedEvent("")
                    End If

                Case SessionEventType.ATTENDANCE_OPEN
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New AttendanceOpenEvent(CType(parametersList(0), Integer))
                    Else
                        ' When no parameter is given, attendance events fall back to 0 rather than
                        ' the -1 used by the slide and question cases.
                        newEvent = New AttendanceOpenEvent(0)
                    End If

                Case SessionEventType.ATTENDANCE_CLOSED
                    ' The checks run from most to fewest parameters. {"12","x"} gives (12, "x");
                    ' {"12"} gives (12, Nothing); no list gives (0, Nothing). When the second
                    ' value is missing it is Nothing here, not an empty string as in the error
                    ' cases.
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 1 Then
                        newEvent = New AttendanceCloseEvent(CType(parametersList(0), Integer), parametersList(1))
                    ElseIf parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New AttendanceCloseEvent(CType(parametersList(0), Integer), Nothing)
                    Else
                        newEvent = New AttendanceCloseEvent(0, Nothing)
                    End If

                Case SessionEventType.BAD_DEVICEID
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        newEvent = New BadDeviceIdEvent(parametersList(0))
                    Else
                        newEvent = New BadDeviceIdEvent("")
                    End If

                Case SessionEventType.BAD_FEEDBACK
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        ' Count is at least 1 inside this branch. Exactly one element pairs it
                        ' with ""; two or more take the first two, so {"a","b","c"} gives
                        ' ("a","b").
                        Select Case parametersList.Count
                            Case 1
                                newEvent = New BadFeedbackEvent(parametersList(0), "")
                            Case Else
                                newEvent = New BadFeedbackEvent(parametersList(0), parametersList(1))
                        End Select
                    Else
                        newEvent = New BadFeedbackEvent("", "")
                    End If

                Case SessionEventType.BAD_RESPONSE
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        Select Case parametersList.Count
                            Case 1
                                newEvent = New BadResponseEvent(parametersList(0), "")
                            Case Else
                                newEvent = New BadResponseEvent(parametersList(0), parametersList(1))
                        End Select
                    Else
                        newEvent = New BadResponseEvent("", "")
                    End If

                Case SessionEventType.BAD_USER_INFO
                    If parametersList IsNot Nothing AndAlso parametersList.Count > 0 Then
                        Select Case parametersList.Count
                            Case 1
                                newEvent = New BadUserInfoEvent(parametersList(0), "")
                            Case Else
                                newEvent = New BadUserInfoEvent(parametersList(0), parametersList(1))
                        End Select
                    Else
                        newEvent = New BadUserInfoEvent("", "")
                    End If

                    ' unknown
                Case Else
                    ' Any value without its own case lands here, including a number cast into the
                    ' enum that has no name. The raw list and time stamp are kept, so the
                    ' parameters are not lost.
                    newEvent = New TTEvents.UnknownSessionEvent(eventType, parametersList, timeStamp)

            End Select

            ' Every branch above assigns newEvent, so this line always runs on a fresh object. The
            ' time stamp is set here, after construction, so it replaces whatever the constructor
            ' left in TimeStamp.
            newEvent.TimeStamp = timeStamp

            Return newEvent

        End Function

        ''' <summary>
        ''' Sorts events by time stamp, then by numeric event type, then by description. For
        ''' example, at equal times SLIDE_VIEWED (103) sorts before QUESTION_POLLING_OPENED (200).
        ''' Both arguments must be non-Nothing, because their members are read directly.
        ''' </summary>
        Public Class TTSessionEventComparer : Implements IComparer(Of TTSessionEvent)


            Public Function Compare(x As TTSessionEvent, y As TTSessionEvent) As Integer Implements IComparer(Of TTSessionEvent).Compare
                Dim returnValue As Integer

                ' First, time stamp
                returnValue = x.TimeStamp.CompareTo(y.TimeStamp)

                If returnValue = 0 Then
                    ' Event type
                    If x.EventType > y.EventType Then
                        returnValue = 1
                    ElseIf x.EventType < y.EventType Then
                        returnValue = -1
                    Else
                        ' event description
                        returnValue = String.Compare(x.GetDescription(), y.GetDescription())
                    End If
                End If

                Return returnValue
            End Function

        End Class
        ''' <summary>
        ''' Each subclass writes its own XML to the writer it is given; the factory and comparer
        ''' never call this.
        ''' </summary>
        Public MustOverride Sub Save(ByRef xWriter As XmlWriter) Implements ITTEvent.Save

        ''' <summary>
        ''' Besides describing the event, the result is the comparer's last tie-breaker, so two
        ''' events of the same type at the same instant are ordered by this text.
        ''' </summary>
        Public MustOverride Function GetDescription() As String Implements ITTEvent.GetDescription


    End Class

End Namespace

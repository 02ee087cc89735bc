' Keeps a JSON-serialisable log of history events. Add stamps a new event with the current local
' time and the running application's version, appends it to events, and returns it. The caller can
' then attach named string parameters to that event through HistoryEvent.Add.
Option Compare Binary
Option Explicit On
Option Strict On
Option Infer Off

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Lorvonia.TT.Utilities

Public Class History

    Public Enum EventType
        ''' <summary>
        ''' Zero is also the value an unset EventType field holds.
        ''' </summary>
        Unknown = 0 ' - for parsing errors only
        CREATED = 1
        CONTINUED = 2
        ROSTER_CHANGED = 101
        OWNER_CHANGED = 102
    End Enum

    Public Class EventParameter
        Public name As String
        Public internalValue As String
        Public value As String

        ''' <summary>
        ''' A shared parameter name that callers can pass as the name argument, so that every event
        ''' spells this key the same way.
        ''' </summary>
        Public Const NEW_VALUE As String = "newValue"

        ''' <summary>
        ''' Newtonsoft.Json puts JSON properties that match no declared field into this dictionary
        ''' when it reads, and writes them back when it saves, so unknown keys survive a round trip.
        ''' </summary>
        <JsonExtensionData()>
        Public schemalessData As Dictionary(Of String, JToken)

        Public Sub New()
        End Sub

        Public Sub New(eventName As String, eventValue As String, Optional eventInternal As String = Nothing)
            Me.name = eventName
            Me.value = eventValue
            Me.internalValue = eventInternal
        End Sub

    End Class
    Public Class HistoryEvent
        Public eventType As EventType
        Public timeStamp As Date
        Public version As String

        Public parameters As List(Of EventParameter) = New List(Of EventParameter)

        <JsonExtensionData()>
        Public schemalessData As Dictionary(Of String, JToken)

        ''' <summary>
        ''' Friend, so code outside this assembly cannot call this constructor and must get events
        ''' through History.Add.
        ''' </summary>
        Friend Sub New()
        End Sub

        Public Sub Add(name As String, value As String, Optional internalValue As String = Nothing)
            parameters.Add(New EventParameter(name, value, internalValue))
        End Sub
    End Class

    Public events As List(Of HistoryEvent) = New List(Of HistoryEvent)

    ''' <summary>
    ''' The event is added to the list before it is returned, so parameters added afterwards through
    ''' the returned reference still appear in events; events keep the order of the calls.
    ''' </summary>
    Public Function Add(eventType As EventType) As HistoryEvent
        Dim evt As HistoryEvent = New HistoryEvent With {
            .eventType = eventType,
            .timeStamp = Now,
            .version = My.Application.Info.Version.ToString
        }
        events.Add(evt)
        Return evt
    End Function

End Class

' Contract for a time-stamped session event that describes itself, saves as XML, and builds a
' TTMessage.
Imports System.Xml

Namespace TTEvents
Public Interface ITTEvent
    Property TimeStamp As Date
    Function GetDescription() As String
    Sub Save(ByRef xWriter As XmlWriter)
    Function CreateEventMessage() As TTMessage

End Interface
End Namespace

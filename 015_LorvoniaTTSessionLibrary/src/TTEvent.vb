''' <summary>
''' Holds an event description, a device id, and a time defaulting to creation.
''' </summary>
Public Class TTEvent
    Public Property Description As String = String.Empty
    Public Property Time As Date = Now
    Public Property DeviceId As String = Nothing
End Class

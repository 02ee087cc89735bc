''' <summary>
''' Holds string constants that name the X-Atmosphere and X-Atmo HTTP headers, so every caller uses
''' the same spelling.
''' </summary>
Friend Module AtmosphereModule
    Public Const TRACKING_ID As String = "X-Atmosphere-tracking-id"
    Public Const FRAMEWORK As String = "X-Atmosphere-Framework"
    Public Const TRANSPORT As String = "X-Atmosphere-Transport"
    Public Const TRACK_MESSAGE_SIZE As String = "X-Atmosphere-TrackMessageSize"
    Public Const PROTOCOL As String = "X-Atmo-Protocol"
End Module

' The host's settings the response sources read and write (also handed to the web channel as its settings).
Public Interface ITTResponseSourceSettings
    Inherits Lorvonia.MelveRen.IMelveRenSettings

    ''' <summary>Preferred RF channel of receiver slot Index (0 to 9).</summary>
    Default Property Item(ByVal Index As Integer) As Integer
    Property AllowMessaging() As Boolean
    Property EnableRemotePoll() As Boolean
    Property RemotePollPort() As Integer
    Property ForceChannelChange() As Boolean
    Property PulseJoinCode() As Integer
    Property LanguageCode() As String
    Property ResponseWareProxyUrl() As String
    Property ResponseWareTimeoutModifier() As Double
    Property ProxyInfo() As ProxyInfo
End Interface

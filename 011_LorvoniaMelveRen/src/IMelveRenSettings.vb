''' <summary>
''' Contains settable options for the MelveRenServer
''' </summary>
''' <remarks></remarks>
Public Interface IMelveRenSettings
    ''' <summary>
    ''' If true, ResponseWare will use original websockets implementation instead of atmosphere.  Defaults to False.
    ''' </summary>
    Property PreferOriginalWebsockets As Boolean
    ''' <summary>
    ''' If true, ResponseWare will always disconnect upon network change and never attempt to reconnect.  Defaults to True.
    ''' </summary>
    Property AlwaysDisconnectOnNetworkChange As Boolean
End Interface

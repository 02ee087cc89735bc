' Callback contract mirroring the four ITTPollingController events, so viewers receive state,
' response and device changes.
Imports Lorvonia.TTSessionLibrary

Public Interface ITTPollingViewer

    Sub OnPollingStateChanged(ByVal newType As ITTPollingController.PollingType, ByVal newState As ITTPollingController.PollingState)
    Sub OnResponseReceived(ByVal response As TTResponse)
    Sub OnResponseCleared(ByVal response As TTResponse)
    Sub OnDevicesChanged()

End Interface

' One attached receiver (FTDI or HID); its events carry the receiver itself and the keypad's device ID.
Friend Interface iReceiver
    ''' <summary>
    ''' Each handler receives the raising receiver as Sender, which tells a listener with several
    ''' attached receivers where the data came from; Sender is declared ByRef in every delegate.
    ''' </summary>
    Delegate Sub ResponseEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Response As String)
    Delegate Sub MultiDigitResponseEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Response As String)
    Delegate Sub FeedbackEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Feedback As String)
    ''' <summary>
    ''' UserData carries the control value, a first name, a last name and a user-info text besides
    ''' the device ID.
    ''' </summary>
    Delegate Sub UserDataEventHandler(ByRef Sender As iReceiver, ByVal DeviceId As String, ByVal Control As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String)
    Delegate Sub TestDataEventHandler(ByRef Sender As iReceiver, ByVal DeviceID As String, ByVal Control As String, ByVal Data As String())
    Delegate Sub PresentationDataEventHandler(ByRef Sender As iReceiver, ByVal DeviceID As String, ByVal Command As String)
    ''' <summary>
    ''' PacketError passes the packet as a string and also as a list of integers.
    ''' </summary>
    Delegate Sub PacketErrorEventHandler(ByRef Sender As iReceiver, ByVal Packet As String, ByVal PacketArray As List(Of Integer))

    Event Response As ResponseEventHandler
    Event MultiDigitResponse As MultiDigitResponseEventHandler
    Event Feedback As FeedbackEventHandler
    Event UserData As UserDataEventHandler
    Event TestData As TestDataEventHandler
    Event PresentationData As PresentationDataEventHandler
    Event PacketError As PacketErrorEventHandler

    ''' <summary>
    ''' Channel is a string here, although the settings store each receiver slot's preferred channel
    ''' as an Integer.
    ''' </summary>
    Property Channel() As String
    ReadOnly Property IsFTDI() As Boolean
    ReadOnly Property Description() As String
    ReadOnly Property IsOpen() As Boolean
    ReadOnly Property SerialNumber() As String
    ReadOnly Property Type() As String
    ReadOnly Property USBSerialNumber() As String
    ReadOnly Property UserArea() As String
    ReadOnly Property Version() As String
    ReadOnly Property LicenseData() As Byte()
    Function Open() As Boolean
    Function Close() As Boolean
    Sub Disconnect()
    ''' <summary>
    ''' StartCorrectPolling takes a string of valid keys, as TTSimulated.Start does; all four
    ''' polling calls report through a Boolean result.
    ''' </summary>
    Function StartPolling() As Boolean
    Function StartCorrectPolling(ByVal Valid As String) As Boolean
    Function StartUserDataPolling() As Boolean
    Function EndPolling() As Boolean
    Function ToggleTestStart(ByVal bShouldAllow As Boolean) As Boolean
End Interface

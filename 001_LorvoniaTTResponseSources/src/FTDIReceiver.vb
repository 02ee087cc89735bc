Imports System.Globalization
Imports System.Text
Imports System.Threading
Imports LorvoniaHID
Imports LorvoniaHID.HIDDevice
Imports Lorvonia

''' <summary>
''' Drives one USB receiver through the FTDI D2XX API. The constructor reads the device's EEPROM
''' strings and then calls Open, which resets the port, reads the receiver ID from the user area,
''' and probes the firmware version to choose between the legacy and the newer command set. Commands
''' are STX…ETX byte frames sent by Write, which blocks until it reads a one-byte ACK or NAK. The
''' StartPolling family configures the receiver and then starts PollThread. PollThread calls the
''' parameterless Read in a loop; Read parses frames into the message and test queues, rebuilding
''' multi-chunk transfers per keypad in Packet objects. PollThread empties those queues into events
''' or Parent calls, and shares _WaitingForResponse, _PollingOpen and the outgoing queue with the
''' calling thread.
''' </summary>
Friend Class FTDIReceiver
    Implements iReceiver

#Region "Private Variables"
    Private Const MAXRETRIES As Integer = 3
    Private _Index As Integer = 0
    ''' <summary>
    ''' Every command frame in this class starts with CharSTX and ends with CharETX. Read scans the
    ''' incoming stream for an STX byte to find where each frame begins.
    ''' </summary>
    Friend Const CharSTX As Integer = &H2
    Friend Const CharETX As Integer = &H3
    ''' <summary>
    ''' Write counts a first reply byte of CharACK as success and CharNAK as refusal. Read also
    ''' marks the in-flight outgoing message done when either byte appears between frames or as a
    ''' framed type.
    ''' </summary>
    Private Const CharACK As Integer = &H6
    Private Const CharNAK As Integer = &H15
    'Receiver commands
    Private Const CommandConfigure As Integer = Asc("c")
    Private Const ModeSetConfiguration As Integer = Asc("0")
    Private Const ModeGetConfiguration As Integer = Asc("1")

    Private Const CommandPoll As Integer = Asc("p")
    Private Const ModeStopPoll As Integer = Asc("0")
    Private Const ModeStartPoll As Integer = Asc("1")
    Private Const ModeStartCorrectPoll As Integer = Asc("2")
    Private Const ModeStreamData As Integer = Asc("s")
    Private Const ModeTestData As Integer = Asc("t")

    Private Const CommandMatch As Integer = Asc("m")
    Private Const ModeStopMatching As Integer = Asc("0")
    Private Const ModeStartMatching As Integer = Asc("1")

    Private Const CommandData As Integer = Asc("d")
    Private Const CommandUserData As Integer = Asc("e")
    Private Const ModeAllowUserData As Integer = Asc("1")
    Private Const ModeDenyUserData As Integer = Asc("0")

    Private Const CommandUserDataAck As Integer = Asc("u")

    Private Const CommandVersion As Integer = Asc("v")
    Private Const ModeGetVersion As Integer = Asc("0")

    Private Const CommandKeypadEE As Integer = Asc("u")
    Private Const ModeSetKeypadEE As Integer = Asc("0")
    Private Const ModeGetKeypadEE As Integer = Asc("1")

    Private Const CommandAllOffOn As Integer = Asc("3")

    Private Const CommandCommandDataMode As Integer = Asc("c")

    'Return types
    Private Enum ReturnType As Byte
        ''' <summary>
        ''' Read casts the byte after STX of every incoming frame to this enum, so each member is a
        ''' frame-type byte. Message.Type reuses it to tell PollThread which event to raise, and
        ''' that is sometimes a different member from the one the frame carried; for example,
        ''' QuestionData frames are queued as Feedback.
        ''' </summary>
        LegacyKeyData = Asc("d")
        KeyData = Asc("k")
        UserData = Asc("e")
        MultiDigitData = Asc("m")
        SingleDigitTestData = Asc("t")
        PresentationData = Asc("p")
        QuestionData = Asc("q")
        AlphaData = Asc("a")
        MultiDigitTestData = Asc("x")
        NXTAlphaData = 148
        KeyDataEnh = 132
        HIDVer = 86
        UserArea = 67
        PresenterCmd = 112
        EraseMsg = 78
        TestMsg = 129
        TestSend = 118
        TestResults = 246
        TestResponse = 130
        TestBlock = 135
        MultiDigit = 120
        Fraction = 121
        Feedback = 128
        Equation = 133
        Essay = 134
        StudentID_Wakeup = 136
        MultiAlpha = 137
        MultiRsp_Numeric = 138
        MultiRsp_Alpha = 139
        True_False = 140
        Single_Numeric = 142
        Single_Alpha = 143
        StudentID = 144
    End Enum
    Friend Enum NXTTestCommandModes As Byte
        Command = Asc("T")
        Request = 241
        Version = 242
        UserID = 243
        Questions = 244
        Description = 245
        Block = 135
        Results = 246
        TestReceived = 118
    End Enum

    ''' <summary>
    ''' Filled only by the Type property from _Description. Write and Channel compare it with "IR",
    ''' so it stays empty until Type is first read, which Open does.
    ''' </summary>
    Private _Type As String = ""
    Private _Description As String = ""
    Private _Channel As String = "n/a"
    Private _USBSerialNumber As String = ""
    Private _ReceiverId As String = ""
    ''' <summary>
    ''' Holds the constructor's handle at first; FT_OpenByIndex in Open then overwrites it. Every
    ''' FTDI call in the class uses this value.
    ''' </summary>
    Private _Handle As Integer = 0

    Private _Version As String = "n/a"
    ''' <summary>
    ''' Set after the first RF/LR version probe, even when that probe failed. Later Open calls then
    ''' only restore the baud rate that matches _IsLegacy and do not probe again.
    ''' </summary>
    Private _RFVersionDetermined As Boolean = False

    Private _IsOpen As Boolean = False
    ''' <summary>
    ''' True when the version request was answered only at 57600 baud, or when the receiver is IR.
    ''' It selects the older one-frame start and stop commands over the per-mode setup done by
    ''' StartReceiving.
    ''' </summary>
    Private _IsLegacy As Boolean = False
    ''' <summary>
    ''' Tracks whether this class last put the receiver into command mode. SetDataMode writes only
    ''' when this is True.
    ''' </summary>
    Private _InCommandMode As Boolean = False

    ''' <summary>
    ''' Three Win32 event handles created in the constructor. EndPolling signals slot 1, so the slot
    ''' order must match the assignments made there.
    ''' </summary>
    Private _RcvEvent As Integer
    Private _StopEvent As Integer
    Private _ExitEvent As Integer
    Private _EventHandles(2) As Integer

    ''' <summary>
    ''' Loop condition of PollThread. EndPolling clears it so the thread leaves its loop after the
    ''' current Read; the start methods set it before creating the thread.
    ''' </summary>
    Private _PollingOpen As Boolean = False
    Private _PollBuffer As String = ""
    ''' <summary>
    ''' Set by Write while it waits for its reply byte. The poll thread's Read then skips reading
    ''' the port, so it cannot consume that ACK or NAK.
    ''' </summary>
    Private _WaitingForResponse As Boolean = False

    Private _PollThread As Thread

    ''' <summary>
    ''' One queued message is in flight at a time. _HasOutgoing means a reply is still awaited,
    ''' _OutgoingStart times the resends and _OutgoingRetry counts the sends left. _OutgoingResult
    ''' ends as CharACK, CharNAK, or &amp;HFF once retries run out.
    ''' </summary>
    Private _OutgoingMsg() As Byte
    Private _OutgoingResult As Byte = 0
    Private _HasOutgoing As Boolean = False
    Private _OutgoingStart As DateTime = Now
    Private _OutgoingRetry As Integer = 5
    ''' <summary>
    ''' AddMessage fills this queue and only the poll thread's Read empties it, so queued frames go
    ''' out only while polling runs.
    ''' </summary>
    Private _OutgoingQueue As New Queue(Of Byte())

    ''' <summary>
    ''' Transfers still being rebuilt, keyed by the six-character keypad ID, so chunks from
    ''' different keypads can arrive interleaved.
    ''' </summary>
    Private oLargePackets As New Dictionary(Of String, Packet)
    ''' <summary>
    ''' Read fills these queues and PollThread empties them after each Read that reports activity.
    ''' </summary>
    Private oMessages As New Queue(Of Message)
    Private oTestMessages As New Queue(Of NXTTestResponseEventArgs)
    Private oTestblock As New Queue(Of NXTTestResponseEventArgs)
    Private oTestResponse As New Queue(Of NXTTestResponseEventArgs)
    Private oTestSend As New Queue(Of NXTTestResponseEventArgs)
    Private Parent As RIDevices

    ''' <summary>
    ''' Fixed frames sent as-is by Write. The bytes between STX and ETX are the command letter, the
    ''' mode, and any arguments.
    ''' </summary>
    Private RcvrCommandStartPoll() As Byte = {&H2, Asc("p"), Asc("1"), &H3}
    Private RcvrCommandStartPollNoAck() As Byte = {&H2, Asc("p"), Asc("s"), &H3}
    Private RcvrCommandStartPollTest() As Byte = {&H2, Asc("p"), Asc("t"), Asc("0"), Asc("5"), Asc("0"), Asc("0"), &H3}
    Private RcvrCommandEndPoll() As Byte = {&H2, Asc("p"), Asc("0"), &H3}
    Private RcvrCommandStartUserData() As Byte = {&H2, CommandUserData, Asc("1"), &H3}
    Private RcvrCommandEndUserData() As Byte = {&H2, CommandUserData, Asc("0"), &H3}
    Private RcvrCommandStartMatch() As Byte = {&H2, Asc("m"), Asc("1"), &H3}
    Private RcvrCommandEndMatch() As Byte = {&H2, Asc("m"), Asc("0"), &H3}
    Private RcvrCommandCommandMode() As Byte = {&H2, Asc("p"), Asc("c"), Asc("0"), &H3}
    Private RcvrCommandDataMode() As Byte = {&H2, Asc("p"), Asc("c"), Asc("1"), &H3}
    Private RcvrCommandAllOff() As Byte = {&H2, Asc("p"), CommandAllOffOn, Asc("0"), &H3}
    Private RcvrCommandGetChannel() As Byte = {&H2, Asc("c"), Asc("1"), &H3}
    Private RcvrCommandGetVersion() As Byte = {&H2, CommandVersion, ModeGetVersion, &H3}
    ''' <summary>
    ''' Shared templates. SetPollingMode and EndPolling overwrite byte 2 with the data type to
    ''' switch on or off, and byte 3 holds the on/off flag, so each template keeps the last type
    ''' written into it.
    ''' </summary>
    Private StartNewPollModeCommand() As Byte = {&H2, Asc("p"), &H0, Asc("1"), &H3}
    Private EndNewPollModeCommand() As Byte = {&H2, Asc("p"), &H0, Asc("0"), &H3}
    ''' <summary>
    ''' The Channel setter overwrites bytes 3 to 5 with three ASCII digits before sending this
    ''' frame.
    ''' </summary>
    Private SetChannelCommand() As Byte = {&H2, Asc("c"), Asc("0"), &H0, &H0, &H0, &H3}

    ''' <summary>
    ''' Data-type codes that StartReceiving and SetPollingMode write into byte 2 of the newer
    ''' poll-mode frames.
    ''' </summary>
    Private Const CommandKeyData As Integer = &H6B
    Private Const CommandMultiDigit As Integer = &H6D
    Private Const CommandPresentation As Integer = &H70
    Private Const CommandSingleDigitTestData As Integer = &H74

    Private Const CommandQuestionData As Integer = &H71

    Private Const CommandNXTFeedback As Integer = &H80
    Private Const CommandAlphaData As Integer = &H61
    Private Const CommandNXTAlphaData As Integer = &H94
    Private Const CommandStreamData As Integer = &H7A
    Private Const CommandCorrectPollData As Integer = &H64
    Private Const CommandMultiDigitTestData As Integer = &H78
    Private Const CommandSpecialUserDataAck As Integer = &H75
    Private Const CommandZeroBased As Integer = &H91
    Private Const CommandDuplicates As Integer = &H92

    ''' <summary>
    ''' ASCII '1' and '0', used as on/off or mode flags inside command frames.
    ''' </summary>
    Private Const ModeAllow As Integer = &H31
    Private Const ModeDeny As Integer = &H30
    Private Const ModeCommand As Integer = &H30
    Private Const ModeData As Integer = &H31
    Private Const ModeDisableAll As Integer = &H30
    Private Const ModeEnableAll As Integer = &H31

    ''' <summary>
    ''' Indicates whether the channel has already been read from this receiver.
    ''' </summary>
    Private bStillGood As Boolean = False
    ''' <summary>
    ''' Set when the device cannot be queried, opened or closed. The constructor then returns early,
    ''' so the event handles and the index are never set and callers must check Disabled.
    ''' </summary>
    Private bDisabled As Boolean = False

    ''' <summary>
    ''' 64 KiB buffer where the poll thread collects incoming data. iReadStart is where the next
    ''' read lands, so a partial frame kept from the previous Read stays at the front and new bytes
    ''' are appended to it.
    ''' </summary>
    Private bReadBuffer(65535) As Byte
    Private iReadStart As Integer = 0

    ''' <summary>
    ''' Hold the checksums that were good in case a packet will repeat.
    ''' </summary>
    Private oRememberedGoodChecksums As New SortedList(Of String, DateTime)
#End Region

#Region "Events"
    ''' <summary>
    ''' All of these are raised only from PollThread, so handlers run on the background thread, not
    ''' on the thread that started polling.
    ''' </summary>
    Public Event Feedback As iReceiver.FeedbackEventHandler Implements iReceiver.Feedback
    Public Event Response As iReceiver.ResponseEventHandler Implements iReceiver.Response
    Public Event MultiDigitResponse As iReceiver.MultiDigitResponseEventHandler Implements iReceiver.MultiDigitResponse
    Public Event UserData As iReceiver.UserDataEventHandler Implements iReceiver.UserData
    Public Event TestData As iReceiver.TestDataEventHandler Implements iReceiver.TestData
    Public Event PresentationData As iReceiver.PresentationDataEventHandler Implements iReceiver.PresentationData
    Public Event PacketError As iReceiver.PacketErrorEventHandler Implements iReceiver.PacketError
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Reads the device string by index, retrying if needed, then opens the device by that
    ''' description only to read its EEPROM strings, and closes it again. It then creates the event
    ''' handles and calls Open, which reopens by index. A failure before that point sets bDisabled
    ''' and leaves the object unusable.
    ''' </summary>
    Friend Sub New(ByVal Index As Integer, ByVal oRIDevice As RIDevices)
        Parent = oRIDevice
        ' Pre-sized 64-character buffers that FT_EE_ReadEx fills with the EEPROM strings.
        Dim Manufacturer As String = Space(64)
        Dim ManufacturerID As String = Space(64)
        Dim DeviceDescription As String = Space(64)
        Dim DeviceSerialNumber As String = Space(64)
        Dim FTData As FTDIAccess.FT_PROGRAM_DATA
        ' The D2XX FT_PROGRAM_DATA structure needs these signature values set before the EEPROM
        ' read. Version selects which structure layout the driver fills.
        FTData.Signature1 = 0
        FTData.Signature2 = &HFFFFFFFF
        FTData.Version = 2
        Dim Handle As Integer
        'Try to prevent a lock
        Dim DeviceString As String = Space(64)
        FTDIAccess.FT_Status = FTDIAccess.FT_GetDeviceString(Index, DeviceString, &H40000002)
        If FTDIAccess.FT_Status <> FTDIAccess.FT_OK Then
            Dim Retries As Integer = 0
            ' Up to five more attempts at 100 ms intervals, so at most six calls and about half a
            ' second of waiting before the device is marked disabled.
            While FTDIAccess.FT_Status <> FTDIAccess.FT_OK And Retries < 5
                Thread.Sleep(100)
                FTDIAccess.FT_Status = FTDIAccess.FT_GetDeviceString(Index, DeviceString, &H40000002)
                Retries = Retries + 1
            End While
            If FTDIAccess.FT_Status <> FTDIAccess.FT_OK Then
                bDisabled = True
                Exit Sub
            End If
        End If
        ' The driver writes a NUL-terminated string into the space-filled buffer, and only the
        ' text before the first Chr(0) is kept as the description used for opening.
        FTDIAccess.FT_Description = Left(DeviceString, InStr(1, DeviceString, Chr(0)) - 1)
        FTDIAccess.FT_Status = FTDIAccess.FT_OpenByDescription(FTDIAccess.FT_Description, 2, Handle)
        If FTDIAccess.FT_Status <> FTDIAccess.FT_OK Then
            bDisabled = True
            Exit Sub
        End If
        Thread.Sleep(100)
        ' Errors from the EEPROM read are swallowed. The description and serial buffers may then
        ' keep their space filling, and the constructor carries on.
        Try
            FTDIAccess.FT_Status = FTDIAccess.FT_EE_ReadEx(Handle, FTData, Manufacturer, ManufacturerID, DeviceDescription, DeviceSerialNumber)
        Catch ex As Exception
        End Try
        ' The temporary handle is closed here; Open reopens the device by index and replaces
        ' _Handle.
        FTDIAccess.FT_Status = FTDIAccess.FT_Close(Handle)
        If FTDIAccess.FT_Status <> FTDIAccess.FT_OK Then
            bDisabled = True
            Exit Sub
        End If
        _Index = Index
        _Handle = Handle
        _Description = DeviceDescription
        _USBSerialNumber = DeviceSerialNumber
        ' With zero flags, CreateEvent makes auto-reset events that start unsignaled.
        _RcvEvent = FTDIAccess.CreateEvent(0, 0, 0, "")
        _StopEvent = FTDIAccess.CreateEvent(0, 0, 0, "")
        _ExitEvent = FTDIAccess.CreateEvent(0, 0, 0, "")
        _EventHandles(0) = _RcvEvent
        _EventHandles(1) = _StopEvent
        _EventHandles(2) = _ExitEvent
        ' The result is not checked here; a failed open sets bDisabled instead.
        Open()
    End Sub
#End Region

#Region "Accessors"
    ReadOnly Property IsFTDI() As Boolean Implements iReceiver.IsFTDI
        Get
            Return True
        End Get
    End Property

    ReadOnly Property Disabled() As Boolean
        Get
            Return bDisabled
        End Get
    End Property

    ''' <summary>
    ''' While polling, or once the channel has been read, this returns the cached value without
    ''' touching the device, because the poll thread owns the port. Otherwise it sends the
    ''' get-channel frame, and for newer receivers it enters command mode first. The first digit in
    ''' the reply that has two more characters after it starts the three-character channel; for
    ''' example, a reply "AB123" gives "123".
    ''' </summary>
    Property Channel() As String Implements iReceiver.Channel
        Get
            If _PollingOpen Or bStillGood Then
                Return _Channel
            Else
                Dim ChannelRead As String = ""
                If Open() Then
                    If _Type = "IR" Then
                        Return "n/a"
                    Else
                        If Not _IsLegacy Then SetCommandMode()
                        _Channel = "n/a"
                        If Write(RcvrCommandGetChannel) Then
                            If Read(ChannelRead) Then
                                For i As Integer = 0 To ChannelRead.Length - 1
                                    If IsNumeric(ChannelRead.Substring(i, 1)) Then
                                        If i + 3 <= ChannelRead.Length Then
                                            _Channel = ChannelRead.Substring(i, 3)
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
                ' Set even when the read failed, so later reads return the cached value, including
                ' "n/a", without asking the receiver again.
                bStillGood = True
                Return _Channel
            End If
        End Get
        Set(ByVal Value As String)
            If _Type <> "IR" Then
                Try
                    If _PollThread IsNot Nothing Then
                        If _PollThread.IsAlive Then
                            _PollThread.Suspend()
                        End If
                    End If
                    If IsNumeric(Value) Then
                        If ((Val(Value) > 0) And Val(Val(Value) < 83)) Then
                            Dim bytes As Byte() = Encoding.UTF8.GetBytes(Value)
                            SetChannelCommand(3) = &H30
                            SetChannelCommand(4) = &H30
                            SetChannelCommand(5) = &H30
                            Select Case bytes.Length
                                Case 1
                                    SetChannelCommand(5) = bytes(0)
                                Case 2
                                    SetChannelCommand(5) = bytes(1)
                                    SetChannelCommand(4) = bytes(0)
                                Case 3
                                    SetChannelCommand(5) = bytes(2)
                                    SetChannelCommand(4) = bytes(1)
                                    SetChannelCommand(3) = bytes(0)
                            End Select
                            If Not _IsLegacy Then SetCommandMode()
                            If Write(SetChannelCommand) Then
                                _Channel = Chr(SetChannelCommand(3)) & Chr(SetChannelCommand(4)) & Chr(SetChannelCommand(5))
                            Else
                                _Channel = Chr(SetChannelCommand(3)) & Chr(SetChannelCommand(4)) & Chr(SetChannelCommand(5))
                            End If
                            ' Returns to data mode only while polling runs; otherwise the receiver
                            ' is left in command mode.
                            If Not _IsLegacy AndAlso _PollingOpen Then SetDataMode()
                        End If
                    End If
                Catch
                Finally
                    If _PollThread IsNot Nothing Then
                        If _PollThread.IsAlive Then
                            _PollThread.Resume()
                        End If
                    End If
                End Try
            End If
        End Set
    End Property

    ReadOnly Property Description() As String Implements iReceiver.Description
        Get
            Return _Description
        End Get
    End Property

    ReadOnly Property IsOpen() As Boolean Implements iReceiver.IsOpen
        Get
            Return _IsOpen
        End Get
    End Property

    ''' <summary>
    ''' Returns the first six characters of the EEPROM user area, set in Open. It stays empty if
    ''' that area held five characters or fewer.
    ''' </summary>
    ReadOnly Property SerialNumber() As String Implements iReceiver.SerialNumber
        Get
            Return _ReceiverId
        End Get
    End Property

    ''' <summary>
    ''' Worked out again on every read from _Description, falling back to "RF" when none of the
    ''' three markers appears. It also stores the result in _Type, which Write and Channel compare
    ''' against.
    ''' </summary>
    ReadOnly Property Type() As String Implements iReceiver.Type
        Get
            If _Description.IndexOf("IR Receiver") > -1 Then
                _Type = "IR"
            ElseIf _Description.IndexOf("RF Receiver") > -1 Then
                _Type = "RF"
            ElseIf _Description.IndexOf("LR Receiver") > -1 Then
                _Type = "LR"
            Else
                _Type = "RF"
            End If
            Return _Type
        End Get
    End Property

    ReadOnly Property USBSerialNumber() As String Implements iReceiver.USBSerialNumber
        Get
            Return _USBSerialNumber
        End Get
    End Property

    ReadOnly Property UserArea() As String Implements iReceiver.UserArea
        Get
            If Open() Then
                Return ReadUserArea()
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Before the first RF/LR probe this calls Open, which performs the probe. Open returns at once
    ''' when the port is already open, so the probe only runs when the port was closed.
    ''' </summary>
    ReadOnly Property Version() As String Implements iReceiver.Version
        Get
            If Not _RFVersionDetermined Then
                If Open() Then
                    Return _Version
                Else
                    Return "n/a"
                End If
            Else
                Return _Version
            End If
        End Get
    End Property

    ReadOnly Property LicenseData() As Byte() Implements iReceiver.LicenseData
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region "Public Subs and Functions"
    ''' <summary>
    ''' Aborts the poll thread first so it stops using the handle, then closes the port. If FT_Close
    ''' fails it returns False and _IsOpen stays True.
    ''' </summary>
    Function Close() As Boolean Implements iReceiver.Close
        If _PollThread IsNot Nothing Then
            If _PollThread.IsAlive Then
                _PollThread.Abort()
            End If
        End If
        If _IsOpen Then
            FTDIAccess.FT_Status = FTDIAccess.FT_Close(_Handle)
            If FTDIAccess.FT_Status <> FTDIAccess.FT_OK Then
                Return False
            End If
            _IsOpen = False
        End If
        Return True
    End Function

    Sub Disconnect() Implements iReceiver.Disconnect
        Close()
    End Sub

    ''' <summary>
    ''' Clears _PollingOpen so PollThread leaves its loop, signals the stop event and waits 50 ms.
    ''' It then tells the receiver to stop: legacy receivers get the single stop-poll frame, while
    ''' newer ones enter command mode, switch all modes off and disable key data, and are left in
    ''' command mode. Both FTDI buffers are purged so no stale bytes reach the next session.
    ''' </summary>
    Function EndPolling() As Boolean Implements iReceiver.EndPolling
        _PollingOpen = False
        FTDIAccess.SetEvent(_EventHandles(1))
        Thread.Sleep(50)
        If _IsLegacy Then
            Write(RcvrCommandEndPoll)
        Else
            SetCommandMode()
            Write(RcvrCommandAllOff)
            ' Reuses the shared end-mode template, with byte 2 set to the key-data type.
            EndNewPollModeCommand(2) = CommandKeyData
            Write(EndNewPollModeCommand)
        End If
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_TX)
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)
        Return True
    End Function

    ''' <summary>
    ''' Opens by index and resets the device, then sets 8 data bits, one stop bit and no parity,
    ''' with a 200 ms read timeout and a 500 ms write timeout. It then reads the receiver ID and
    ''' picks a baud rate by receiver type, probing the firmware version the first time for RF and
    ''' LR receivers. It returns at once if the port is already open.
    ''' </summary>
    Function Open() As Boolean Implements iReceiver.Open
        If _IsOpen Then Return True
        Dim FirmwareVersion As String
        Dim VersionPosition As Integer
        Dim ex As Exception
        Thread.Sleep(100)
        'No need to lock devices since only a few active commands are going to every be going to receivers.
        FTDIAccess.FT_Status = FTDIAccess.FT_OpenByIndex(_Index, _Handle)
        If FTDIAccess.FT_Status <> FTDIAccess.FT_OK Then
            If Not bDisabled Then bDisabled = True
            Return False
        End If
        ' Set before the reset so that the Close call on a failed reset actually closes the
        ' handle.
        _IsOpen = True
        FTDIAccess.FT_Status = FTDIAccess.FT_ResetDevice(_Handle)
        Thread.Sleep(10)
        If FTDIAccess.FT_Status = FTDIAccess.FT_OK Then
            FTDIAccess.FT_Status = FTDIAccess.FT_SetDataCharacteristics(_Handle, 8, 0, 0)
            FTDIAccess.FT_Status = FTDIAccess.FT_SetTimeouts(_Handle, 200, 500)
            If FTDIAccess.FT_Status = FTDIAccess.FT_OK Then
            End If
        Else
            Close()
            'No need for connectionpipe to know. (Like tcpreceiver)
            Return False
        End If
        Dim ReceiverId As String = ""
        ReceiverId = ReadUserArea()
        ' An ID of five characters or fewer is ignored, leaving _ReceiverId at its earlier value,
        ' which is empty the first time.
        If ReceiverId.Length > 5 Then
            _ReceiverId = ReceiverId.Substring(0, 6)
        End If

        FirmwareVersion = "n/a"

        ' Reading Type here also fills _Type, which Write needs for its IR reply rule.
        Select Case Type
            Case "RF", "LR"
                ' The probe first tries 100000 baud and parses the digits after 'z', so a reply
                ' containing "z?42" gives "4.2". If the write or the read fails, it drops to 57600
                ' and parses after 'v', so "v31" gives "3.1", and an answer at that rate marks the
                ' receiver legacy. If both attempts fail, the version stays "n/a" and _IsLegacy
                ' stays False.
                If Not _RFVersionDetermined Then
                    Try
                        FTDIAccess.FT_Status = FTDIAccess.FT_SetBaudRate(_Handle, 100000)
                        SetCommandMode()
                        If Write(RcvrCommandGetVersion) Then
                            If Not Read(FirmwareVersion) Then
                                FTDIAccess.FT_Status = FTDIAccess.FT_SetBaudRate(_Handle, 57600)
                                Thread.Sleep(50)
                                If Write(RcvrCommandGetVersion) Then
                                    If Read(FirmwareVersion) Then
                                        VersionPosition = FirmwareVersion.IndexOf("v")
                                        If VersionPosition > -1 AndAlso VersionPosition + 2 < FirmwareVersion.Length Then
                                            _Version = FirmwareVersion.Substring(VersionPosition + 1, 1) & "." & FirmwareVersion.Substring(VersionPosition + 2, 1)
                                        Else
                                            _Version = "n/a"
                                        End If
                                        _IsLegacy = True
                                    End If
                                End If
                            Else
                                VersionPosition = FirmwareVersion.IndexOf("z")
                                If VersionPosition > -1 AndAlso VersionPosition + 3 < FirmwareVersion.Length Then
                                    _Version = FirmwareVersion.Substring(VersionPosition + 2, 1) & "." & FirmwareVersion.Substring(VersionPosition + 3, 1)
                                Else
                                    _Version = "n/a"
                                End If
                            End If
                        Else
                            FTDIAccess.FT_Status = FTDIAccess.FT_SetBaudRate(_Handle, 57600)
                            Thread.Sleep(50)
                            If Write(RcvrCommandGetVersion) Then
                                If Read(FirmwareVersion) Then
                                    VersionPosition = FirmwareVersion.IndexOf("v")
                                    If VersionPosition > -1 AndAlso VersionPosition + 2 < FirmwareVersion.Length Then
                                        _Version = FirmwareVersion.Substring(VersionPosition + 1, 1) & "." & FirmwareVersion.Substring(VersionPosition + 2, 1)
                                    Else
                                        _Version = "n/a"
                                    End If
                                    _IsLegacy = True
                                End If
                            End If
                        End If
                    Catch ex
                        _Version = "n/a"
                    End Try
                    _RFVersionDetermined = True
                Else
                    ' The reset in Open clears the port settings, so on each later open the baud
                    ' rate that matches the earlier probe result is set again.
                    If _IsLegacy Then
                        FTDIAccess.FT_Status = FTDIAccess.FT_SetBaudRate(_Handle, 57600)
                    Else
                        FTDIAccess.FT_Status = FTDIAccess.FT_SetBaudRate(_Handle, 100000)
                    End If
                End If
            ' IR receivers always run at 19200 baud with the legacy frames and report no version.
            Case "IR"
                FTDIAccess.FT_Status = FTDIAccess.FT_SetBaudRate(_Handle, 19200)
                _IsLegacy = True
                _Version = "n/a"
            Case Else
                _Version = "n/a"
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Sends the answer key together with the correct-poll command. The length byte is '0' plus the
    ''' number of answers, followed by one byte per answer character; for example, legacy "AB" gives
    ''' 02 'p' '2' '2' 'A' 'B' 03. The 20-byte buffer limits the key to 15 answers in the legacy
    ''' layout and 14 in the newer one, which has an extra mode byte.
    ''' </summary>
    Function StartCorrectPolling(ByVal sAnswers As String) As Boolean Implements iReceiver.StartCorrectPolling
        Dim bPacket(19) As Byte
        _PollBuffer = ""

        If _PollingOpen Then EndPolling()

        If _IsLegacy Then
            bPacket(0) = CharSTX
            bPacket(1) = CommandPoll
            bPacket(2) = ModeStartCorrectPoll
            bPacket(3) = 48 + sAnswers.Length
            For iIndex As Integer = 4 To sAnswers.Length + 3
                bPacket(iIndex) = Asc(sAnswers(iIndex - 4))
            Next
            bPacket(sAnswers.Length + 4) = CharETX
            Write(bPacket)

        Else
            ' Newer receivers have every data mode switched off before the answer frame is sent.
            Write(RcvrCommandAllOff)
            bPacket(0) = CharSTX
            bPacket(1) = CommandPoll
            bPacket(2) = CommandCorrectPollData
            bPacket(3) = ModeAllow

            bPacket(4) = 48 + sAnswers.Length
            For iIndex As Integer = 5 To sAnswers.Length + 4
                bPacket(iIndex) = Asc(sAnswers(iIndex - 5))
            Next
            bPacket(sAnswers.Length + 5) = CharETX

            ' Trimmed so the frame ends at ETX, because Write sends the whole array length.
            ReDim Preserve bPacket(sAnswers.Length + 5)
            Write(bPacket)
            ' Passes False so the all-off frame, already sent before the answer key, is not sent
            ' again after it.
            StartReceiving(False)
        End If

        ' Purged after setup so the replies to the configuration writes are not parsed as data by
        ' the new poll thread.
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_TX)
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)

        _PollingOpen = True
        ' A new thread is created each time. The old one was only told to stop, through EndPolling
        ' clearing the flag it loops on.
        _PollThread = New Thread(AddressOf PollThread)
        _PollThread.Start()
        Return True
    End Function

    ''' <summary>
    ''' Follows the same sequence as StartPolling, except that legacy receivers get the user-data
    ''' enable frame. Newer receivers get the full StartReceiving setup, which switches user data on
    ''' only when Parent has that mode selected.
    ''' </summary>
    Function StartUserDataPolling() As Boolean Implements iReceiver.StartUserDataPolling
        If _PollingOpen Then EndPolling()
        Purge()
        oMessages.Clear()
        iReadStart = 0
        _PollBuffer = ""
        If Not _IsLegacy Then
            StartReceiving(True)
        Else
            Write(RcvrCommandStartUserData)
        End If

        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_TX)
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)

        _PollingOpen = True
        _PollThread = New Thread(AddressOf PollThread)
        _PollThread.Start()
        Return True
    End Function

    ''' <summary>
    ''' Ends any running session, then clears queued messages, the partial-frame offset and the
    ''' buffered data. It configures the receiver, with one start frame for legacy receivers or
    ''' per-mode setup for newer ones, purges, and starts PollThread. _PollingOpen must be True
    ''' before the thread starts, because PollThread exits as soon as it sees False.
    ''' </summary>
    Function StartPolling() As Boolean Implements iReceiver.StartPolling
        If _PollingOpen Then EndPolling()
        Purge()
        oMessages.Clear()
        iReadStart = 0
        _PollBuffer = ""
        If _IsLegacy Then
            Write(RcvrCommandStartPoll)
        Else
            StartReceiving(True)
        End If

        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_TX)
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)

        _PollingOpen = True
        _PollThread = New Thread(AddressOf PollThread)
        _PollThread.Start()
        Return True
    End Function
#End Region

#Region "Friend Subs and Functions"
    ''' <summary>
    ''' Also resets iReadStart, because once port data is discarded any partial frame kept at the
    ''' front of bReadBuffer can no longer be completed.
    ''' </summary>
    Private Sub Purge()
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)
        iReadStart = 0
    End Sub

    ''' <summary>
    ''' Sends the command-mode frame twice, purging RX before each send. Only the second send's
    ''' reply decides the return value and _InCommandMode; the first send's result is discarded.
    ''' </summary>
    Private Function SetCommandMode() As Boolean
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)
        Write(RcvrCommandCommandMode)
        FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)
        If Write(RcvrCommandCommandMode) Then
            _InCommandMode = True
            Return True
        Else
            _InCommandMode = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the data-mode frame only when this class believes the receiver is in command mode;
    ''' otherwise it reports success without writing anything.
    ''' </summary>
    Private Function SetDataMode() As Boolean
        If _InCommandMode Then
            If Write(RcvrCommandDataMode) Then
                _InCommandMode = False
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sends a command and waits for its reply: it writes the whole array, sleeps 40 ms, then reads
    ''' one byte within the 200 ms read timeout. ACK gives True, NAK gives False, and a zero byte
    ''' from an IR receiver gives True. Any other byte, or no byte, since NewByte starts at 0,
    ''' causes a resend, up to five sends in all. A failed or short write, or a closed port, returns
    ''' False at once.
    ''' </summary>
    Private Function Write(ByRef Command() As Byte) As Boolean
        Dim bytesWritten As Integer
        Dim NewByte As Byte
        Dim iRetry As Integer = 5

        If _IsOpen Then
            'Cancel any leftover checksums.
            FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_RX)
            FTDIAccess.FT_Purge(_Handle, FTDIAccess.FT_PURGE_TX)
            While iRetry > 0
                ' Keeps the poll thread's Read off the port until the reply byte is read; every
                ' way out of the loop clears it again.
                _WaitingForResponse = True
                FTDIAccess.FT_Status = FTDIAccess.FT_Write_Bytes(_Handle, Command(0), Command.Length, bytesWritten)
                If FTDIAccess.FT_Status = FTDIAccess.FT_OK And bytesWritten = Command.Length Then
                    Thread.Sleep(40)
                    FTDIAccess.FT_Status = FTDIAccess.FT_Read_Bytes(_Handle, NewByte, 1, bytesWritten)
                    If NewByte = CharACK Then
                        _WaitingForResponse = False
                        Return True
                    ElseIf NewByte = CharNAK Then
                        _WaitingForResponse = False
                        Return False
                    ElseIf _Type = "IR" AndAlso NewByte = 0 Then
                        _WaitingForResponse = False
                        Return True
                    Else
                        iRetry -= 1
                    End If
                Else
                    _WaitingForResponse = False
                    Return False
                End If
            End While
            _WaitingForResponse = False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the in-progress Packet for a keypad ID, creating an empty one on first use. Callers
    ''' remove the entry when its transfer completes or breaks, so the next chunk 0 starts from a
    ''' fresh Packet.
    ''' </summary>
    Private Function GetPacket(ByVal DeviceID As String) As Packet
        If Not oLargePackets.ContainsKey(DeviceID) Then
            oLargePackets.Add(DeviceID, New Packet)
        End If
        Return oLargePackets(DeviceID)
    End Function

    ''' <summary>
    ''' Performs one read of up to 256 bytes, bounded by the read timeout set in Open, and returns
    ''' what arrived as ASCII text. It is used for replies read right after a Write, such as the
    ''' channel and version, outside the poll loop.
    ''' </summary>
    Private Function Read(ByRef StringBuffer As String) As Boolean
        Dim byteBuffer(255) As Byte
        Dim bytesBuffered As Integer
        If Open() Then
            FTDIAccess.FT_Status = FTDIAccess.FT_Read_Bytes(_Handle, byteBuffer(0), byteBuffer.Length, bytesBuffered)
            If FTDIAccess.FT_Status = FTDIAccess.FT_OK Then
                If bytesBuffered > 0 Then
                    StringBuffer = System.Text.Encoding.ASCII.GetString(byteBuffer, 0, bytesBuffered)
                    Return True
                Else
                    StringBuffer = ""
                    Return False
                End If
            Else
                StringBuffer = ""
                Return False
            End If
        Else
            StringBuffer = ""
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only enqueues the frame; Read sends it later on the poll thread. When more than four are
    ''' waiting, Read drops the oldest down to four and sends the first of those, so with six queued
    ''' it discards two and sends the third.
    ''' </summary>
    Public Sub AddMessage(ByVal Message As Byte())
        _OutgoingQueue.Enqueue(Message)
    End Sub

    ''' <summary>
    ''' Maps each byte to the character with the same code, except &amp;H7F, which becomes "√". An
    ''' iLength of zero or less gives an empty string.
    ''' </summary>
    Private Function GetNXTString(ByVal bData() As Byte, ByVal iStart As Integer, ByVal iLength As Integer) As String
        Dim sReturn As String = ""
        For iIndex As Integer = iStart To iStart + iLength - 1
            Select Case bData(iIndex)
                Case &H7F
                    sReturn &= "√"
                Case Else
                    sReturn &= ChrW(bData(iIndex))
            End Select
        Next
        Return sReturn
    End Function

    ''' <summary>
    ''' Works like GetNXTString but with a wider substitution table for codes 125 to 134, so bytes
    ''' 65 and 128 give "Aé". Code 132 and every code outside that range map straight through.
    ''' </summary>
    Private Function GetXRString(ByVal bData() As Byte, ByVal iStart As Integer, ByVal iLength As Integer) As String
        Dim sReturn As String = ""
        For iIndex As Integer = iStart To iStart + iLength - 1
            Select Case bData(iIndex)
                Case 125
                    sReturn &= "e"
                Case 126
                    sReturn &= "√"
                Case 127
                    sReturn &= "á"
                Case 128
                    sReturn &= "é"
                Case 129
                    sReturn &= "í"
                Case 130
                    sReturn &= "ó"
                Case 131
                    sReturn &= "ú"
                Case 133
                    sReturn &= "°"
                Case 134
                    sReturn &= "€"
                Case Else
                    sReturn &= ChrW(bData(iIndex))
            End Select
        Next
        Return sReturn
    End Function

    ''' <summary>
    ''' Builds the checksum reply in a 37-byte array and queues it with AddMessage. The frame is
    ''' STX, 'T', the six ID characters, the version command byte, then 1 for good or 0 for bad,
    ''' followed by spaces, with ETX at index 35. The ID must have at least six characters, each
    ''' with a code below 256.
    ''' </summary>
    Private Sub SendChecksumResult(ByVal DeviceID As String, ByVal bGood As Boolean)
        Dim bPacket(36) As Byte
        bPacket(0) = &H2
        bPacket(1) = Asc("T")
        For iIndex As Integer = 0 To 5
            bPacket(iIndex + 2) = CByte(AscW(DeviceID.Chars(iIndex)))
        Next
        bPacket(8) = CommandVersion
        If bGood Then bPacket(9) = &H1 Else bPacket(9) = &H0
        For iIndex As Integer = 0 To 25
            bPacket(iIndex + 10) = Asc(" ")
        Next
        bPacket(35) = &H3
        AddMessage(bPacket)
    End Sub

    ''' <summary>
    ''' Performs one step of the poll loop. It first services the outgoing message, resending after
    ''' 40 ms while a reply is awaited, and then starts the next queued frame. It then appends
    ''' whatever the port holds to bReadBuffer at iReadStart and parses every complete frame, moving
    ''' an incomplete tail to the front for the next call. It returns True when bytes were read or a
    ''' message still awaits its reply, which tells PollThread to empty its queues.
    ''' </summary>
    Private Function Read() As Boolean
        Dim bChecksum As Byte
        Dim iMsgLen As Integer
        Dim bDelayed As Boolean = False
        If Open() Then
            Dim iIndex As Integer
            Dim eRT As ReturnType

            If _HasOutgoing Then
                ' Each resend uses up one of five tries; when they run out the result becomes &HFF
                ' and the queue moves on.
                If (Now - _OutgoingStart).TotalMilliseconds > 40 Then
                    _OutgoingRetry -= 1
                    If _OutgoingRetry > 0 Then
                        FTDIAccess.FT_Status = FTDIAccess.FT_Write_Bytes(_Handle, _OutgoingMsg(0), _OutgoingMsg.Length, iIndex)
                        _OutgoingStart = Now
                    Else
                        _OutgoingResult = &HFF
                        _HasOutgoing = False
                    End If
                End If
            End If

            ' Resends the current frame every 5 ms while it is no longer flagged as awaiting a
            ' reply but no result has been recorded yet, using the same retry counter.
            If Not _HasOutgoing AndAlso _OutgoingMsg IsNot Nothing AndAlso _OutgoingResult = 0 Then
                If (Now - _OutgoingStart).TotalMilliseconds > 5 Then
                    _OutgoingRetry -= 1
                    If _OutgoingRetry > 0 Then
                        FTDIAccess.FT_Status = FTDIAccess.FT_Write_Bytes(_Handle, _OutgoingMsg(0), _OutgoingMsg.Length, iIndex)
                        _OutgoingStart = Now
                    Else
                        _HasOutgoing = False
                        _OutgoingResult = &HFF
                    End If
                End If
            End If

            If Not _HasOutgoing AndAlso _OutgoingQueue.Count > 0 Then
                While _OutgoingQueue.Count > 4
                    _OutgoingQueue.Dequeue()
                End While
                _OutgoingMsg = _OutgoingQueue.Dequeue
                If _OutgoingMsg IsNot Nothing Then
                    _OutgoingResult = 0
                    _OutgoingRetry = 5
                    _HasOutgoing = True
                    FTDIAccess.FT_Status = FTDIAccess.FT_Write_Bytes(_Handle, _OutgoingMsg(0), _OutgoingMsg.Length, iIndex)
                    _OutgoingStart = Now
                End If
            End If

            ' Skipped while Write waits for its reply, so bDelayed stays False and nothing is read
            ' in this call. FT_GetStatus returns the RX queue length in iIndex, which is capped to
            ' the space left after iReadStart so the read never runs past bReadBuffer; bDelayed
            ' then serves as the "data ready" flag.
            If Not _WaitingForResponse Then
                FTDIAccess.FT_Status = FTDIAccess.FT_GetStatus(_Handle, iIndex, bDelayed, bChecksum)
                If iIndex > 0 Then
                    If iIndex > bReadBuffer.Length - iReadStart Then iIndex = bReadBuffer.Length - iReadStart
                    bDelayed = True
                Else
                    bDelayed = False
                End If
            End If


            If bDelayed Then
                FTDIAccess.FT_Status = FTDIAccess.FT_Read_Bytes(_Handle, bReadBuffer(iReadStart), iIndex, iMsgLen)
                If FTDIAccess.FT_Status = FTDIAccess.FT_OK Then
                    If iMsgLen > 0 Then
                        ' IR receivers send text lines split on CRLF. A line of exactly seven
                        ' characters is read as a six-character keypad ID followed by the key, so
                        ' "1234565" gives ID "123456" and key "5". Lines are kept only while
                        ' Parent has key data switched on.
                        If Type = "IR" Then
                            Dim sLine As String
                            Dim aSplit() As String = Split(System.Text.Encoding.ASCII.GetString(bReadBuffer, 0, iMsgLen), vbCrLf)
                            For iIndex = 0 To aSplit.Length - 1
                                sLine = aSplit(iIndex)
                                If sLine.Length = 7 Then
                                    If Parent(RIDevices.ReceiverModes.KeyData) Then oMessages.Enqueue(New Message(Left(sLine, 6), ReturnType.KeyData, Right(sLine, 1)))
                                End If
                            Next
                        Else
                            Dim iEnd As Integer = iReadStart + iMsgLen
                            Dim I As Integer = 0
                            While I <= iEnd
                                ' Bytes outside a frame are skipped, but a loose ACK or NAK among
                                ' them completes the in-flight outgoing message.
                                While I < iEnd AndAlso bReadBuffer(I) <> 2
                                    If bReadBuffer(I) = CharACK Then
                                        _OutgoingResult = CharACK
                                        _HasOutgoing = False
                                    ElseIf bReadBuffer(I) = CharNAK Then
                                        _OutgoingResult = CharNAK
                                        _HasOutgoing = False
                                    End If
                                    I += 1
                                End While
                                ' No STX remains, so everything has been used and the next read
                                ' starts at the front of the buffer.
                                If I >= iEnd Then
                                    iReadStart = 0
                                    GoTo Done
                                End If
                                Dim iMessageStart As Integer = I
                                ' Fewer than three bytes from the STX onward means the type and
                                ' length bytes have not both arrived. The tail is moved to the
                                ' front and iReadStart is set to its length; for example, STX at
                                ' 100 with iEnd 102 moves two bytes and sets iReadStart to 2.
                                If iMessageStart + 3 > iEnd Then
                                    iReadStart = iEnd - iMessageStart
                                    For iIndex = iMessageStart To iEnd - 1
                                        bReadBuffer(iIndex - iMessageStart) = bReadBuffer(iIndex)
                                    Next
                                    GoTo Done
                                End If
                                If I > 65000 Then
                                    iReadStart = iEnd - iMessageStart
                                    For iIndex = iMessageStart To iEnd - 1
                                        bReadBuffer(iIndex - iMessageStart) = bReadBuffer(iIndex)
                                    Next
                                    I = 0
                                    iMessageStart = 0
                                    iEnd = iReadStart
                                End If
                                ' Works out the whole frame's length from STX to ETX. ACK and NAK
                                ' frames are three bytes and legacy key data is nine; every other
                                ' type gives its total length in the byte after the type.
                                eRT = CType(bReadBuffer(iMessageStart + 1), ReturnType)
                                Select Case eRT
                                    Case CType(CharACK, ReturnType)
                                        iMsgLen = 3
                                    Case CType(CharNAK, ReturnType)
                                        iMsgLen = 3
                                    Case ReturnType.LegacyKeyData
                                        ' No length byte: STX, "d", the six-character keypad ID, then the key.
                                        iMsgLen = 9
                                    Case Else
                                        iMsgLen = bReadBuffer(iMessageStart + 2)
                                End Select
                                Dim DeviceID As String = Nothing
                                ' The frame is not complete yet, so it is kept for the next call
                                ' in the same way as a short header.
                                If iMessageStart + iMsgLen > iEnd Then
                                    iReadStart = iEnd - iMessageStart
                                    For iIndex = iMessageStart To iEnd - 1
                                        bReadBuffer(iIndex - iMessageStart) = bReadBuffer(iIndex)
                                    Next
                                    GoTo Done
                                End If
                                ' Legacy key layout: STX, 'd', six ID bytes from offset 2, and the
                                ' key at offset 8. No ETX check is made.
                                If eRT = ReturnType.LegacyKeyData Then
                                    DeviceID = System.Text.Encoding.ASCII.GetString(bReadBuffer, iMessageStart + 2, 6)
                                    oMessages.Enqueue(New Message(DeviceID, eRT, System.Text.Encoding.ASCII.GetString(bReadBuffer, iMessageStart + 8, 1)))
                                    I = iMessageStart + iMsgLen
                                Else
                                    Dim bEndChk As Boolean = False
                                    Select Case iMsgLen
                                        Case 24, 36, 7, 11, 10, 3, 6, 32, 28
                                        Case Else
                                            I += 1
                                    End Select
                                    If iMsgLen >= 3 AndAlso bReadBuffer(iMessageStart + iMsgLen - 1) = 3 Then
                                        bEndChk = True
                                    Else
                                        I += 1
                                    End If
                                    If bEndChk Then
                                        ' Layout of newer frames: STX, type, length, the
                                        ' six-character keypad ID at offsets 3 to 8, type-specific
                                        ' bytes at 9 and 10, then the payload from 11 up to the
                                        ' ETX, which is length - 12 bytes. For example, length 24
                                        ' gives 12 payload bytes at offsets 11 to 22 and ETX at
                                        ' 23.
                                        If iMsgLen > 3 Then DeviceID = System.Text.Encoding.ASCII.GetString(bReadBuffer, iMessageStart + 3, 6)
                                        Dim iPacketID As Integer = 0
                                        Select Case eRT
                                            Case ReturnType.KeyData
                                                oMessages.Enqueue(New Message(DeviceID, eRT, GetXRString(bReadBuffer, iMessageStart + 9, 1)))
                                            ' All these answer types are merged into AlphaData, so
                                            ' PollThread raises one Response event for them after
                                            ' CharacterSwap.
                                            Case ReturnType.AlphaData, ReturnType.MultiDigitData, ReturnType.MultiDigitTestData, ReturnType.MultiAlpha, ReturnType.MultiRsp_Numeric, ReturnType.MultiRsp_Alpha, ReturnType.True_False, ReturnType.Single_Numeric, ReturnType.Single_Alpha
                                                oMessages.Enqueue(New Message(DeviceID, ReturnType.AlphaData, GetXRString(bReadBuffer, iMessageStart + 11, iMsgLen - 12)))
                                            Case ReturnType.QuestionData
                                                ' QuestionData frames are queued as Feedback, so
                                                ' PollThread raises Feedback with the text passed
                                                ' through unchanged.
                                                oMessages.Enqueue(New Message(DeviceID, ReturnType.Feedback, GetXRString(bReadBuffer, iMessageStart + 11, iMsgLen - 12)))
                                            Case ReturnType.PresentationData
                                                oMessages.Enqueue(New Message(DeviceID, ReturnType.PresentationData, GetXRString(bReadBuffer, iMessageStart + 11, iMsgLen - 12)))
                                            Case ReturnType.Fraction, ReturnType.Equation, ReturnType.NXTAlphaData
                                                oMessages.Enqueue(New Message(DeviceID, eRT, GetNXTString(bReadBuffer, iMessageStart + 11, iMsgLen - 12)))
                                            Case CharACK
                                                _OutgoingResult = CharACK
                                                _HasOutgoing = False
                                            Case CharNAK
                                                _OutgoingResult = CharNAK
                                                _HasOutgoing = False
                                            Case ReturnType.StudentID_Wakeup, ReturnType.StudentID
                                                oMessages.Enqueue(New Message(DeviceID, ReturnType.StudentID, GetNXTString(bReadBuffer, iMessageStart + 11, iMsgLen - 12)))
                                            ' Gives two messages: a 15-character ID at offset 11
                                            ' queued as StudentID, and the key at offset 26 queued
                                            ' as KeyData. PollThread raises no event for StudentID
                                            ' messages.
                                            Case ReturnType.KeyDataEnh
                                                oMessages.Enqueue(New Message(DeviceID, ReturnType.StudentID, GetNXTString(bReadBuffer, iMessageStart + 11, 15)))
                                                oMessages.Enqueue(New Message(DeviceID, ReturnType.KeyData, GetNXTString(bReadBuffer, iMessageStart + 26, 1)))
                                            Case ReturnType.TestBlock
                                                Dim oBlockArgs As New NXTTestResponseEventArgs(SerialNumber, DeviceID, Nothing, bReadBuffer(iMessageStart + 11))
                                                oTestblock.Enqueue(oBlockArgs)
                                            ' Six ASCII digits at offsets 13 to 18 form the test
                                            ' number, so "004217" gives 4217; non-digit bytes can
                                            ' push it outside 0 to 999999, in which case it is
                                            ' reset to 0. The 16 bytes from offset 11, which
                                            ' include those digits, are passed on along with the
                                            ' byte at offset 9.
                                            Case ReturnType.TestMsg
                                                Dim iTestNumber As Integer = 0
                                                For iDigit As Integer = 0 To 5
                                                    iTestNumber = iTestNumber * 10 + (bReadBuffer(iMessageStart + 13 + iDigit) - 48)
                                                Next
                                                If iTestNumber < 0 OrElse iTestNumber > 999999 Then
                                                    iTestNumber = 0
                                                End If
                                                Dim bTestData(15) As Byte
                                                Array.Copy(bReadBuffer, iMessageStart + 11, bTestData, 0, 16)
                                                Dim oMsgArgs As New NXTTestResponseEventArgs(SerialNumber, DeviceID, bTestData, bReadBuffer(iMessageStart + 9), iTestNumber)
                                                oTestMessages.Enqueue(oMsgArgs)
                                            ' A nonzero byte at offset 9, with offset 10 not 255,
                                            ' marks a response that fits in one frame, and its 16
                                            ' bytes from offset 11 go straight out. Anything else
                                            ' is a chunk of a longer transfer numbered (offset 9)
                                            ' * 100 + (offset 10). Chunk 0 is the header and
                                            ' numbered chunks follow; a trailer with both bytes
                                            ' 255 gives 25755 and carries the checksum.
                                            Case ReturnType.TestResponse
                                                If bReadBuffer(iMessageStart + 9) <> 0 And Not (bReadBuffer(iMessageStart + 10) = 255) Then
                                                    Dim bResponseData(15) As Byte
                                                    Array.Copy(bReadBuffer, iMessageStart + 11, bResponseData, 0, 16)
                                                    Dim oResponseArgs As New NXTTestResponseEventArgs(SerialNumber, DeviceID, bResponseData, bReadBuffer(iMessageStart + 9), CInt(bReadBuffer(iMessageStart + 10)))
                                                    oTestResponse.Enqueue(oResponseArgs)
                                                ElseIf iMsgLen >= 12 Then
                                                    iPacketID = bReadBuffer(iMessageStart + 9) * 100 + bReadBuffer(iMessageStart + 10)
                                                    Dim bResponseChunk(iMsgLen - 13) As Byte
                                                    Array.Copy(bReadBuffer, iMessageStart + 11, bResponseChunk, 0, iMsgLen - 12)
                                                    Dim oResponsePacket As Packet = GetPacket(DeviceID)
                                                    oResponsePacket.AddToPacket(eRT, iPacketID, bResponseChunk)
                                                    Select Case oResponsePacket.Status
                                                        Case Packet.ePacketStatus.Malformed
                                                            oLargePackets.Remove(DeviceID)
                                                        Case Packet.ePacketStatus.Complete
                                                            If oResponsePacket.CheckSumPassed() Then
                                                                ' Completed transfers are tagged 246, the
                                                                ' TestResults value, and carry the location byte
                                                                ' taken from the header.
                                                                Dim oCompleteArgs As New NXTTestResponseEventArgs(SerialNumber, DeviceID, oResponsePacket.oData, CByte(246), oResponsePacket.iLocation)
                                                                oTestResponse.Enqueue(oCompleteArgs)
                                                            End If
                                                            oLargePackets.Remove(DeviceID)
                                                        Case Packet.ePacketStatus.Clear
                                                            oResponsePacket.Type = eRT
                                                    End Select
                                                End If
                                            ' Chunk numbers here are multiplied by 256, so the
                                            ' trailer with both bytes 255 is 65535, which
                                            ' AddToPacket also accepts as a trailer.
                                            Case ReturnType.TestSend
                                                If iMsgLen < 12 Then Exit Select
                                                iPacketID = bReadBuffer(iMessageStart + 9) * 256 + bReadBuffer(iMessageStart + 10)
                                                Dim bSendChunk(iMsgLen - 13) As Byte
                                                Array.Copy(bReadBuffer, iMessageStart + 11, bSendChunk, 0, iMsgLen - 12)
                                                ' A trailer with no transfer in progress is a repeat
                                                ' of one already finished. If a good checksum for
                                                ' this keypad was recorded within the last 5000 ms,
                                                ' the reply is good again; otherwise the reply is
                                                ' bad and the record is dropped.
                                                If Not oLargePackets.ContainsKey(DeviceID) AndAlso iPacketID = 65535 Then
                                                    If oRememberedGoodChecksums.ContainsKey(DeviceID) Then
                                                        Dim dRemembered As DateTime = oRememberedGoodChecksums(DeviceID)
                                                        If DateTime.Compare(dRemembered.AddMilliseconds(5000), Now) > 0 Then
                                                            SendChecksumResult(DeviceID, True)
                                                        Else
                                                            SendChecksumResult(DeviceID, False)
                                                            oRememberedGoodChecksums.Remove(DeviceID)
                                                        End If
                                                    Else
                                                        SendChecksumResult(DeviceID, False)
                                                    End If
                                                Else
                                                    ' Only the trailer gets a reply. A good checksum
                                                    ' sends good, queues the data with the packet's type
                                                    ' byte and length, and records the time for repeats.
                                                    ' A bad checksum forgets any record and sends bad,
                                                    ' and a malformed trailer also sends bad.
                                                    Dim oSendPacket As Packet = GetPacket(DeviceID)
                                                    oSendPacket.AddToPacket(eRT, iPacketID, bSendChunk)
                                                    Select Case oSendPacket.Status
                                                        Case Packet.ePacketStatus.Malformed
                                                            oLargePackets.Remove(DeviceID)
                                                            If iPacketID = 65535 Then
                                                                SendChecksumResult(DeviceID, False)
                                                            End If
                                                        Case Packet.ePacketStatus.Complete
                                                            If oSendPacket.CheckSumPassed() Then
                                                                SendChecksumResult(DeviceID, True)
                                                                Dim oSendArgs As New NXTTestResponseEventArgs(SerialNumber, DeviceID, oSendPacket.oData, CByte(oSendPacket.Type), oSendPacket.iLength)
                                                                oTestSend.Enqueue(oSendArgs)
                                                                If Not oRememberedGoodChecksums.ContainsKey(DeviceID) Then
                                                                    oRememberedGoodChecksums.Add(DeviceID, Now)
                                                                Else
                                                                    oRememberedGoodChecksums(DeviceID) = Now
                                                                End If
                                                            Else
                                                                If oRememberedGoodChecksums.ContainsKey(DeviceID) Then
                                                                    oRememberedGoodChecksums.Remove(DeviceID)
                                                                End If
                                                                SendChecksumResult(DeviceID, False)
                                                            End If
                                                            oLargePackets.Remove(DeviceID)
                                                        Case Packet.ePacketStatus.Clear
                                                            oSendPacket.Type = eRT
                                                    End Select
                                                End If
                                            ' Rebuilt here directly rather than through
                                            ' AddToPacket. Chunk 0 holds a four-digit decimal
                                            ' length at offset 11 and an eight-character control
                                            ' number at offset 15, and allocates length + 17
                                            ' bytes, so "0010" gives 27. Numbered chunks from 1
                                            ' are appended in order, and a repeat of the previous
                                            ' number is ignored, while any other out-of-order
                                            ' chunk drops the transfer.
                                            Case ReturnType.SingleDigitTestData
                                                If iMsgLen < 12 Then Exit Select
                                                iPacketID = bReadBuffer(iMessageStart + 9) * 100 + bReadBuffer(iMessageStart + 10)
                                                Dim oTestPacket As Packet = GetPacket(DeviceID)
                                                Try
                                                    If iPacketID = 0 Then
                                                        oTestPacket.DeviceID = DeviceID
                                                        oTestPacket.Type = eRT
                                                        oTestPacket.iMsgNbr = 1
                                                        Dim sTestLength As String = GetXRString(bReadBuffer, iMessageStart + 11, 4)
                                                        If IsNumeric(sTestLength) Then
                                                            oTestPacket.iLength = CInt(sTestLength)
                                                        Else
                                                            oTestPacket.iLength = 0
                                                        End If
                                                        oTestPacket.ControlNumber = System.Text.Encoding.ASCII.GetString(bReadBuffer, iMessageStart + 15, 8)
                                                        oTestPacket.oData = New Byte(oTestPacket.iLength + 16) {}
                                                    ElseIf iPacketID = 25755 Then
                                                        ' The checksum sits at offset 14, the fourth payload
                                                        ' byte, the same place AddToPacket reads as
                                                        ' bChunk(3). The data is queued only if the sum mod
                                                        ' 256 matches; bytes 200 and 100 sum to 300, so the
                                                        ' checksum must be 44.
                                                        oTestPacket.iCheckSum = bReadBuffer(iMessageStart + 14)
                                                        Dim iTestSum As Integer = 0
                                                        For iByte As Integer = 0 To oTestPacket.Index - 1
                                                            iTestSum += oTestPacket.oData(iByte)
                                                        Next
                                                        If iTestSum Mod 256 = oTestPacket.iCheckSum Then
                                                            Dim oTestMessage As New Message(oTestPacket.DeviceID, oTestPacket.Type, GetXRString(oTestPacket.oData, 0, oTestPacket.iLength))
                                                            oTestMessage.ControlNumber = Trim(oTestPacket.ControlNumber)
                                                            oMessages.Enqueue(oTestMessage)
                                                        End If
                                                        oLargePackets.Remove(DeviceID)
                                                    ElseIf iPacketID = oTestPacket.iMsgNbr Then
                                                        If oTestPacket.oData.Length >= oTestPacket.Index + iMsgLen - 12 Then
                                                            Array.Copy(bReadBuffer, iMessageStart + 11, oTestPacket.oData, oTestPacket.Index, iMsgLen - 12)
                                                            oTestPacket.Index += iMsgLen - 12
                                                            oTestPacket.iMsgNbr += 1
                                                        Else
                                                            oLargePackets.Remove(DeviceID)
                                                        End If
                                                    ElseIf oTestPacket.iMsgNbr = 0 Then
                                                        oLargePackets.Remove(DeviceID)
                                                    ElseIf iPacketID <> oTestPacket.iMsgNbr - 1 Then
                                                        oLargePackets.Remove(DeviceID)
                                                    End If
                                                Catch ex As Exception
                                                    oLargePackets.Remove(DeviceID)
                                                End Try
                                            ' User-area frames are passed over without producing a
                                            ' message.
                                            Case ReturnType.UserArea
                                            ' Every other type, user data included, is rebuilt the
                                            ' same way as single-digit test data, with the length
                                            ' limited to 0 to 9999. The trailer queues a message
                                            ' only when chunk 0 was seen and at least iLength
                                            ' bytes have arrived.
                                            Case Else
                                                If iMsgLen < 12 Then Exit Select
                                                iPacketID = bReadBuffer(iMessageStart + 9) * 100 + bReadBuffer(iMessageStart + 10)
                                                Dim oDataPacket As Packet = GetPacket(DeviceID)
                                                If iPacketID = 0 Then
                                                    oDataPacket.DeviceID = DeviceID
                                                    oDataPacket.Type = eRT
                                                    oDataPacket.iMsgNbr = 1
                                                    oDataPacket.Index = 0
                                                    Dim sDataLength As String = GetXRString(bReadBuffer, iMessageStart + 11, 4)
                                                    If IsNumeric(sDataLength) AndAlso Val(sDataLength) >= 0 AndAlso Val(sDataLength) <= 9999 Then
                                                        oDataPacket.iLength = CInt(sDataLength)
                                                    Else
                                                        oDataPacket.iLength = 0
                                                    End If
                                                    oDataPacket.ControlNumber = System.Text.Encoding.ASCII.GetString(bReadBuffer, iMessageStart + 15, 8)
                                                    oDataPacket.oData = New Byte(oDataPacket.iLength + 16) {}
                                                ElseIf iPacketID = 25755 Then
                                                    If oDataPacket.iMsgNbr > 0 AndAlso oDataPacket.iLength <= oDataPacket.Index Then
                                                        oDataPacket.iCheckSum = bReadBuffer(iMessageStart + 14)
                                                        Dim iDataSum As Integer = 0
                                                        For iByte As Integer = 0 To oDataPacket.Index - 1
                                                            iDataSum += oDataPacket.oData(iByte)
                                                        Next
                                                        If iDataSum Mod 256 = oDataPacket.iCheckSum Then
                                                            oMessages.Enqueue(New Message(oDataPacket.DeviceID, oDataPacket.Type, GetXRString(oDataPacket.oData, 0, oDataPacket.iLength)))
                                                        End If
                                                    End If
                                                    oLargePackets.Remove(DeviceID)
                                                ElseIf iPacketID = oDataPacket.iMsgNbr Then
                                                    If oDataPacket.oData IsNot Nothing AndAlso oDataPacket.oData.Length >= oDataPacket.Index + iMsgLen - 12 Then
                                                        Array.Copy(bReadBuffer, iMessageStart + 11, oDataPacket.oData, oDataPacket.Index, iMsgLen - 12)
                                                        oDataPacket.Index += iMsgLen - 12
                                                        oDataPacket.iMsgNbr += 1
                                                    Else
                                                        oLargePackets.Remove(DeviceID)
                                                    End If
                                                ElseIf oDataPacket.iMsgNbr = 0 Then
                                                    oLargePackets.Remove(DeviceID)
                                                ElseIf iPacketID <> oDataPacket.iMsgNbr - 1 Then
                                                    oLargePackets.Remove(DeviceID)
                                                End If
                                        End Select
                                        ' Moves past this frame's ETX to the next unread byte.
                                        I = iMessageStart + iMsgLen
                                    Else
                                        I += 1
                                    End If
                                End If
                                If I >= iEnd Then
                                    iReadStart = 0
                                    Exit While
                                End If
                            End While
                        End If
                    End If
                End If
            Else
                Return False
            End If

        Else
            Return False
        End If
Done:
        ' True when bytes were read in this call or a sent frame still awaits its reply;
        ' PollThread then empties its queues, and otherwise it sleeps for 1 ms.
        If bDelayed Or _HasOutgoing Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reads up to 25 bytes of the FTDI EEPROM user area, strips NULs and trims spaces. Any failure
    ''' returns an empty string, which Open treats as no receiver ID.
    ''' </summary>
    Private Function ReadUserArea() As String
        Dim ReceiverID As String = Space(25)
        Dim pdtLen As Integer
        FTDIAccess.FT_Status = FTDIAccess.FT_EE_UARead(_Handle, ReceiverID, 25, pdtLen)
        If FTDIAccess.FT_Status = FTDIAccess.FT_OK Then
            Return Trim(ReceiverID.Replace(vbNullChar, ""))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Sends one poll-mode frame for the test-question type named in HIDDevice, and returns True
    ''' whatever the receiver answers.
    ''' </summary>
    Public Function ToggleTestStart(ByVal bShouldAllow As Boolean) As Boolean Implements iReceiver.ToggleTestStart
        SetPollingMode(HIDDevice.NXT_TEST_QUESTION_ENABLED, bShouldAllow)
        Return True
    End Function

#End Region

#Region "Private Subs and Functions"
    ''' <summary>
    ''' Sets up a newer receiver: it enters command mode, optionally switches all modes off, enables
    ''' each data type chosen by Parent with its own frame, and returns to data mode. The version is
    ''' parsed once and kept in a Static local, which VB keeps per instance, and text that will not
    ''' parse, such as "n/a", counts as 1.0. For example, "4.7" is above 4.6 and also enables NXT
    ''' alpha data, while "2.2" is not above 2.2 and skips the advanced branch.
    ''' </summary>
    Private Function StartReceiving(ByVal reset As Boolean)
        Static dVersion As Double
        SetCommandMode()

        If reset Then Write(RcvrCommandAllOff)

        ' With no Parent it returns before the mode setup and before SetDataMode, leaving the
        ' receiver in command mode.
        If Parent Is Nothing Then Return False

        If dVersion = 0 Then
            Try
                If Not Double.TryParse(Version, System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture.NumberFormat, dVersion) Then
                    dVersion = 1.0
                End If
            Catch ex As Exception
                dVersion = 1.0
            End Try
        End If

        ' An advanced receive mode is sent directly as the mode byte, followed by the zero-based
        ' and duplicate flags from Parent.
        If Parent._AdvReceiveMode > 0 And dVersion > 2.2 Then
            SetPollingMode(Parent._AdvReceiveMode, True)
            If Parent._AdvReceiveMode = RIDevices.AdvancedReceiverModes.Alpha And dVersion > 4.6 Then
                SetPollingMode(CommandNXTAlphaData, True)
            End If
            SetPollingMode(CommandZeroBased, Parent.bZeroBased)
            SetPollingMode(CommandDuplicates, Parent.bAllowDuplicates)
        Else
            If Parent(RIDevices.ReceiverModes.KeyData) Then SetPollingMode(CommandKeyData, True)
            If Parent(RIDevices.ReceiverModes.AlphaData) Then
                SetPollingMode(CommandAlphaData, True)
                If dVersion > 4.6 Then SetPollingMode(CommandNXTAlphaData, True)
            End If
            If Parent(RIDevices.ReceiverModes.MultiDigitData) Then SetPollingMode(CommandMultiDigit, True)
            If Parent(RIDevices.ReceiverModes.MultiDigitTestData) Then SetPollingMode(CommandMultiDigitTestData, True)
            If Parent(RIDevices.ReceiverModes.SingleDigitTestData) Then SetPollingMode(CommandSingleDigitTestData, True)
            If Parent(RIDevices.ReceiverModes.SpecialUserData) Then SetPollingMode(CommandSpecialUserDataAck, True)
            If Parent(RIDevices.ReceiverModes.StreamData) Then SetPollingMode(CommandStreamData, True)
        End If
        If Parent(RIDevices.ReceiverModes.SingleDigitTestData) Then SetPollingMode(CommandSingleDigitTestData, True)
        ' Presenter, user and question data are applied after either branch, and question data
        ' also enables the feedback type.
        If Parent(RIDevices.ReceiverModes.PresenterData) Then SetPollingMode(CommandPresentation, True)
        If Parent(RIDevices.ReceiverModes.UserData) Then SetPollingMode(CommandUserData, True)
        If Parent(RIDevices.ReceiverModes.QuestionData) Then
            SetPollingMode(CommandQuestionData, True)
            SetPollingMode(CommandNXTFeedback, True)
        End If
        ' SetDataMode writes only if the earlier SetCommandMode succeeded, because it checks
        ' _InCommandMode.
        SetDataMode()
        Return True
    End Function

    ''' <summary>
    ''' Writes the type into byte 2 of the shared start or end template and sends the frame; for
    ''' example, key data enabled gives 02 'p' 6B '1' 03.
    ''' </summary>
    Private Sub SetPollingMode(ByVal Mode As Byte, ByVal Enable As Boolean)
        If Enable Then
            StartNewPollModeCommand(2) = Mode
            Write(StartNewPollModeCommand)
        Else
            EndNewPollModeCommand(2) = Mode
            Write(EndNewPollModeCommand)
        End If
    End Sub

    ''' <summary>
    ''' Applied to some text before it is raised as an event. '}' and '~' are codes 125 and 126, the
    ''' same pair GetXRString maps when decoding bytes.
    ''' </summary>
    Private Function CharacterSwap(ByVal sOriginal As String) As String
        sOriginal = sOriginal.Replace("}", "e")
        sOriginal = sOriginal.Replace("~", "√")
        Return sOriginal
    End Function

    ''' <summary>
    ''' Loops while _PollingOpen is True. After each Read that reports activity, it empties
    ''' oMessages into events and then the four test queues into Parent's Raise methods, always in
    ''' that order; otherwise it sleeps for 1 ms before the next Read.
    ''' </summary>
    Private Sub PollThread()
        Dim oMessage As Message
        Dim TRArgs As NXTTestResponseEventArgs
        Do While _PollingOpen
            If Read() Then
                While oMessages.Count > 0
                    oMessage = oMessages.Dequeue
                    Select Case oMessage.Type
                        Case ReturnType.KeyData
                            RaiseEvent Response(Me, oMessage.ID, oMessage.Data)
                        Case ReturnType.LegacyKeyData
                            RaiseEvent Response(Me, oMessage.ID, oMessage.Data)
                        Case ReturnType.AlphaData
                            RaiseEvent Response(Me, oMessage.ID, CharacterSwap(oMessage.Data))
                        Case ReturnType.MultiDigitData
                            RaiseEvent MultiDigitResponse(Me, oMessage.ID, oMessage.Data)
                        Case ReturnType.QuestionData
                            RaiseEvent Feedback(Me, oMessage.ID, CharacterSwap(oMessage.Data))
                        Case ReturnType.UserData
                            ' Expects at least three tab-separated fields: an ID and two further
                            ' values, passed after the control number.
                            Dim aUserParts() As String = Split(CharacterSwap(oMessage.Data), vbTab)
                            RaiseEvent UserData(Me, oMessage.ID, oMessage.ControlNumber, aUserParts(0), aUserParts(1), aUserParts(2))
                        Case ReturnType.SingleDigitTestData
                            ' The text is turned back into bytes and rebuilt through
                            ' DeviceLanguage with its XR map before being split on tabs into the
                            ' answer array.
                            Dim aData() As String = Split(DeviceLanguage.BuildString(System.Text.Encoding.ASCII.GetBytes(oMessage.Data), DeviceLanguage.GetXRMap(""), 0, oMessage.Data.Length), vbTab)
                            RaiseEvent TestData(Me, oMessage.ID, oMessage.ControlNumber, aData)
                        Case ReturnType.PresentationData
                            RaiseEvent PresentationData(Me, oMessage.ID, oMessage.Data)
                        Case ReturnType.Essay
                            RaiseEvent Response(Me, oMessage.ID, oMessage.Data)
                        Case ReturnType.NXTAlphaData
                            RaiseEvent Response(Me, oMessage.ID, oMessage.Data)
                        Case ReturnType.Feedback
                            RaiseEvent Feedback(Me, oMessage.ID, oMessage.Data)
                        Case ReturnType.MultiDigitTestData
                        Case Else
                    End Select
                End While
                While oTestMessages.Count > 0
                    TRArgs = oTestMessages.Dequeue
                    Parent.RaiseTestMessage(TRArgs)
                End While
                While oTestblock.Count > 0
                    TRArgs = oTestblock.Dequeue
                    Parent.RaiseTestBlock(TRArgs)
                End While
                While oTestSend.Count > 0
                    TRArgs = oTestSend.Dequeue
                    Parent.RaiseTestSend(TRArgs)
                End While
                While oTestResponse.Count > 0
                    TRArgs = oTestResponse.Dequeue
                    Parent.RaiseTestResponse(TRArgs)
                End While
            Else
                Thread.Sleep(1)
            End If
        Loop
    End Sub
#End Region

    ''' <summary>
    ''' Holds one multi-chunk transfer from one keypad and is driven by AddToPacket. Chunk 0 is a
    ''' header with a four-character length and either a location byte or an eight-character control
    ''' number. Numbered chunks fill oData in order, and a trailer carries the checksum byte. Status
    ''' moves from Clear to InProgress to Complete, or to Malformed after any short, out-of-order or
    ''' oversized chunk.
    ''' </summary>
    Private Class Packet
        Friend DeviceID As String = ""
        Friend oData() As Byte
        Friend iLength As Integer = 0
        Friend iCheckSum As Integer = 0
        Friend iMsgNbr As Integer = 0
        Friend Index As Integer = 0
        Friend ControlNumber As String = ""
        Friend Type As ReturnType
        Friend iLocation As Integer = 0
        Friend Status As ePacketStatus

        Friend Enum ePacketStatus
            Malformed = -1
            Clear = 0
            InProgress = 1
            Complete = 2
        End Enum

        ''' <summary>
        ''' Adds up the first Index bytes of oData and compares the total mod 256 with iCheckSum;
        ''' bytes 250 and 10 sum to 260, so the checksum must be 4.
        ''' </summary>
        Friend Function CheckSumPassed() As Boolean
            'Is packet valid?
            Dim i As Integer = 0
            Dim iCheckSumByte As Integer = 0
            For i = 0 To Index - 1
                iCheckSumByte += oData(i)
            Next
            If iCheckSumByte Mod 256 = iCheckSum Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' For user data and single-digit test data, the header length is four decimal digits. For
        ''' other types each byte minus '0' is a base-16 digit, so "0010" gives 16 and "0100" gives
        ''' 256. A byte below '0' that makes the length negative marks the packet Malformed.
        ''' </summary>
        Friend Sub AddToPacket(ByVal iType As ReturnType, ByVal MsgID As Integer, ByVal bChunk() As Byte)
            Type = iType
            If MsgID = 0 Then
                ' A TestResponse header needs five bytes, four for the length and one for the
                ' location; every other header needs twelve, four for the length and eight for the
                ' control number.
                Dim iHeaderLength As Integer = If(iType = ReturnType.TestResponse, 5, 12)
                If bChunk Is Nothing OrElse bChunk.Length < iHeaderLength Then
                    Status = ePacketStatus.Malformed
                    Return
                End If
                DeviceID = DeviceID
                iMsgNbr += 1
                iLength = 0
                If iType = ReturnType.UserData OrElse iType = ReturnType.SingleDigitTestData Then
                    iLength = bChunk(0) - Asc("0")
                    iLength = iLength * 10 + bChunk(1) - Asc("0")
                    iLength = iLength * 10 + bChunk(2) - Asc("0")
                    iLength = iLength * 10 + bChunk(3) - Asc("0")
                Else
                    iLength = bChunk(0) - Asc("0")
                    iLength = iLength * 16 + bChunk(1) - Asc("0")
                    iLength = iLength * 16 + bChunk(2) - Asc("0")
                    iLength = iLength * 16 + bChunk(3) - Asc("0")
                End If
                If iLength < 0 Then
                    Status = ePacketStatus.Malformed
                    Return
                End If
                If Type = ReturnType.TestResponse Then
                    iLocation = bChunk(4)
                Else
                    ControlNumber = System.Text.Encoding.ASCII.GetString(bChunk, 4, 8)
                End If
                ' oData holds length + 17 bytes, the upper bound ReDim uses being length + 16.
                ReDim oData(iLength + 16)
                Status = ePacketStatus.InProgress
            ElseIf MsgID = 25755 OrElse MsgID = &HFFFF Then
                If bChunk Is Nothing OrElse bChunk.Length < 4 Then
                    Status = ePacketStatus.Malformed
                    Return
                End If
                iCheckSum = bChunk(3)
                If Status = ePacketStatus.InProgress Then
                    Status = ePacketStatus.Complete
                Else
                    Status = ePacketStatus.Malformed
                End If
            Else
                ' A chunk must carry the next expected number and fit inside oData. A repeat, a
                ' gap or an overflow marks the packet Malformed, and the caller then discards it.
                If MsgID = iMsgNbr AndAlso oData IsNot Nothing AndAlso bChunk IsNot Nothing AndAlso Index + bChunk.Length <= oData.Length Then
                    Array.Copy(bChunk, 0, oData, Index, bChunk.Length)
                    Index += bChunk.Length
                    iMsgNbr += 1
                    Status = ePacketStatus.InProgress
                ElseIf iMsgNbr = 0 Then
                    Status = ePacketStatus.Malformed
                Else
                    Status = ePacketStatus.Malformed
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' One decoded item handed from Read to PollThread, where Type picks the event raised.
    ''' ControlNumber is set only for single-digit test data.
    ''' </summary>
    Private Class Message
        Public ID As String
        Public Data As String
        Public Type As ReturnType
        Public Seq As Integer
        Public ControlNumber As String
        Sub New(ByRef sID As String, ByRef bType As ReturnType, ByRef sData As String, Optional ByVal MsgID As Integer = 0)
            ID = sID
            Type = bType
            Data = sData
            Seq = MsgID
        End Sub
    End Class

End Class

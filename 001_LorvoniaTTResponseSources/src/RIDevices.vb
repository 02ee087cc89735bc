' Finds the USB response receivers attached to the machine, builds one receiver object for each
' usable one, and re-raises that receiver's events as this class's own events, with the receiver's
' serial number in front. Nothing is built at construction. Refresh must run before polling, since
' only it calls Initialize to fill the receiver list. The polling calls fan out to every receiver
' in that list, mostly under one shared semaphore, and _PollOpen tracks whether a poll is running
' so that Refresh and Shutdown can end it first. The test methods pack fixed 37-byte frames and
' queue them on receivers whose version is high enough.
Imports System.Threading

Friend Class RIDevices
    ''' <summary>
    ''' Bit flags. Each base value is its own power of two, so modes combine with Or, and the
    ''' ReceiverMode indexer sets, clears or tests single bits.
    ''' </summary>
    Public Enum ReceiverModes
        Disabled = 0
        KeyData = 1
        UserData = 2
        AlphaData = 4
        MultiDigitData = 8
        QuestionData = 16
        PresenterData = 32
        CorrectPollData = 64
        MultiDigitTestData = 128
        SingleDigitTestData = 256
        SpecialUserData = 512
        StreamData = 65536
        ' The names TTResponseSource builds its modes from, each on the receiver's bit for that data.
        AllowSingleMultiResponse = KeyData
        AllowIDs = UserData
        AllowEssay = AlphaData
        AllowMultiResponse = MultiDigitData
        AllowMessaging = QuestionData
        AllowTestData = SingleDigitTestData
        AllowMomentByMoment = StreamData
        ''' <summary>
        ''' Sits on its own bit, 1024, so it can be combined with any data mode above.
        ''' </summary>
        CheckSumValidation = 1024
    End Enum

    ''' <summary>
    ''' Single values, not flags: one of these is chosen per poll and is never Or-ed with another.
    ''' Several are character codes taken from AscW, and the rest are plain numbers.
    ''' </summary>
    Public Enum AdvancedReceiverModes
        None = 0
        Alpha = AscW("a")
        MultRespNumeric = 138
        Numeric = AscW("x")
        Fraction = AscW("y")
        Equation = 133
        Essay = 134
        MultRespAlpha = 137
        TrueFalse = 140
        SingleNumeric = 142
        SingleAlpha = 143
        StudentID = 144
        ' The names TTResponseSource uses, on the receiver's mode byte for that poll.
        SingleResponse_Multi_Alpha = SingleAlpha
        SingleResponse_Multi_NoAlpha = SingleNumeric
        MultiResponse_Multi_Alpha = MultRespAlpha
        MultiResponse_Multi_NoAlpha = MultRespNumeric
        FillInBlank = Alpha
        TestData = AscW("t")
    End Enum

#Region " === Private data members  ================================================"
    ''' <summary>
    ''' One delegate instance per event kind, shared by every receiver that Initialize hooks up, so
    ''' all receivers feed the same forwarding method.
    ''' </summary>
    Private NewResponseHandler As New iReceiver.ResponseEventHandler(AddressOf Responses)
    Private NewMultiDigitResponseHandler As New iReceiver.MultiDigitResponseEventHandler(AddressOf MultiDigitResponses)
    Private NewFeedbackHandler As New iReceiver.FeedbackEventHandler(AddressOf Feedbacks)
    Private NewUserDataHandler As New iReceiver.UserDataEventHandler(AddressOf UserDatas)
    Private NewTestDataHandler As New iReceiver.TestDataEventHandler(AddressOf TestDatas)
    Private NewPresentationDataHandler As New iReceiver.PresentationDataEventHandler(AddressOf PresentationDatas)
    '   ReceiveID -> Input, DeviceID -> Input, Response -> Output
    Public Event Response(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)
    '   ReceiveID -> Input, DeviceID -> Input, Response -> Output
    Public Event MultiDigitResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)
    Public Event Feedback(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Feedback As String)
    Public Event UserData(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String)
    Public Event PresentationData(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Command As String)
    Public Event TestBlock(ByVal e As NXTTestResponseEventArgs)
    Public Event TestData(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Control As String, ByVal Data As String())
    Public Event TestMessage(ByVal e As NXTTestResponseEventArgs)
    Public Event TestResponse(ByVal e As NXTTestResponseEventArgs)
    Public Event TestSend(ByVal e As NXTTestResponseEventArgs)

    ''' <summary>
    ''' A VB event can only be raised from inside its declaring class, so these Friend wrappers let
    ''' other code in the assembly fire the test events.
    ''' </summary>
    Friend Sub RaiseTestBlock(ByVal oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestBlock(oMsg)
    End Sub

    Friend Sub RaiseTestMessage(ByVal oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestMessage(oMsg)
    End Sub

    Friend Sub RaiseTestResponse(ByVal oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestResponse(oMsg)
    End Sub

    Friend Sub RaiseTestSend(ByVal oMsg As NXTTestResponseEventArgs)
        RaiseEvent TestSend(oMsg)
    End Sub

    ''' <summary>
    ''' Holds only the receivers that were built and not disabled. Polling, messaging and the
    ''' Receiver and ReceiverCount properties all work from this list.
    ''' </summary>
    Private _Receivers As New List(Of iReceiver)
    ''' <summary>
    ''' Holds every receiver with the second device-string prefix tested in Initialize, disabled or
    ''' not, because it is added before the Disabled check.
    ''' </summary>
    Private _RCAWReceivers As New List(Of iReceiver)
    Private _ReceiversDetected As Integer = 0
    Private _Initialized As Boolean = False
    ''' <summary>
    ''' True between a Start...Polling call and EndPolling. Refresh and Shutdown read it to decide
    ''' whether polling must be ended first.
    ''' </summary>
    Private _PollOpen As Boolean = False
    Friend _ReceiveMode As ReceiverModes
    Friend _AdvReceiveMode As AdvancedReceiverModes = AdvancedReceiverModes.None
    Friend bZeroBased As Boolean = False
    Friend bAllowDuplicates As Boolean = False

    ' To ensure that only one adapter access attempt occurs at any one time.

    Private oLock As Semaphore = New Semaphore(1, 1)
#End Region

    '=====================================================================================
    '====  Public Property Routines                                                  =====
    '=====================================================================================

    Default Public Property ReceiverMode(ByVal iMode As ReceiverModes) As Boolean
        Get
            ' Reports True only when every bit of iMode is set. With _ReceiveMode = 3 (KeyData Or
            ' UserData), asking for AlphaData gives 3 And 4 = 0, so the result is False, while
            ' asking for 3 gives True.
            Return ((_ReceiveMode And iMode) = iMode)
        End Get
        Set(ByVal NewValue As Boolean)
            If (NewValue = True) Then
                ' Setting a mode only adds its bits and clearing it removes only its bits, so
                ' other modes already set are kept.
                _ReceiveMode = _ReceiveMode Or iMode
            Else
                _ReceiveMode = _ReceiveMode And (Not iMode)
            End If
        End Set

    End Property

    ''' <summary>
    ''' Reads and writes the whole bit set as a raw Integer, with no check that the value is made of
    ''' defined flags.
    ''' </summary>
    Public Property ReceiveMode() As Integer
        Get
            Return _ReceiveMode
        End Get
        Set(ByVal NewValue As Integer)
            _ReceiveMode = NewValue
        End Set
    End Property

    Public Property AdvReceiveMode() As AdvancedReceiverModes
        Get
            Return _AdvReceiveMode
        End Get
        Set(ByVal NewValue As AdvancedReceiverModes)
            _AdvReceiveMode = NewValue
        End Set
    End Property

    ''' <summary>
    ''' Sums the character codes of NewValue and puts that sum, as decimal text, in front of
    ''' NewValue. It hashes the UTF-8 bytes of the result with MD5 and writes the 16 bytes as 32
    ''' uppercase hex characters. The last hex character is then moved to the front. For "AB", the
    ''' sum is 65 + 66 = 131, so the text hashed is "131AB".
    ''' </summary>
    Private Function GenKey(ByVal NewValue As String) As String
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim data As Byte()
        Dim intChars As Integer = 0
        Dim i As Integer
        Dim sb As Text.StringBuilder

        For i = 0 To NewValue.Length - 1
            intChars += Asc(NewValue.Substring(i, 1))
        Next

        data = Text.Encoding.UTF8.GetBytes(intChars.ToString + NewValue)
        data = md5.ComputeHash(data)

        sb = New Text.StringBuilder(32)
        For i = 0 To data.Length - 1
            sb.AppendFormat("{0,2:X2}", data(i))
        Next

        ' Rotates the hex string right by one character: the last character goes in front of the
        ' first 31.
        GenKey = sb.ToString.Substring(sb.ToString.Length - 1, 1) + sb.ToString.Substring(0, sb.ToString.Length - 1)

    End Function

#Region " === Ensure only one device access succeeds                               ================"
    ''' <summary>
    ''' Starts from empty lists on every call, so a Refresh rebuilds both lists rather than adding
    ''' to the old ones. It returns False only when the build loop throws, and in that case the
    ''' semaphore is still released by Finally.
    ''' </summary>
    Private Function Initialize() As Boolean
        If _Receivers Is Nothing Then
            _Receivers = New List(Of iReceiver)
        End If
        _Receivers.Clear()
        If _RCAWReceivers Is Nothing Then
            _RCAWReceivers = New List(Of iReceiver)
        End If
        _RCAWReceivers.Clear()
        ' Updates _ReceiversDetected, which sets how many device indexes the loop below asks
        ' about.
        CheckDevices()
        Console.WriteLine("Devices Detected = " & _ReceiversDetected)
        If (_ReceiversDetected > 0) Then
            Try
                Dim oDevice As FTDIReceiver
                Dim DeviceString As String

                'possible for the sleep mode to complicate things?
                'typically, the device may have been in power down, and asleep when
                'the machine was shutdown.

                ' wait until the adapter is ready to take data
                oLock.WaitOne()

                ' while the adapter is still ready to take data
                For i As Integer = 0 To _ReceiversDetected - 1
                    ' Pre-sizes the buffer that the native call writes the device description
                    ' into.
                    DeviceString = Space(64)
                    Try
                        ' If this call throws, the empty Catch leaves DeviceString as 64 spaces.
                        ' Neither prefix test below matches that, so the index is skipped without
                        ' a receiver being built.
                        FT_Status = FT_GetDeviceString(i, DeviceString, &H40000002)
                    Catch yex As Exception

                    End Try
                    ' Devices under the first prefix that do not contain "Receiver" are passed
                    ' over. Every other device under the general prefix gets a receiver object.
                    If (DeviceString.StartsWith("ResponseCard(R) RF") And Not DeviceString.Contains("Receiver")) Then
                        'Skip it.
                    ElseIf (DeviceString.StartsWith("ResponseCard")) Then
                        oDevice = New FTDIReceiver(i, Me)

                        Console.WriteLine("Built Receiver " & i)
                        If (DeviceString.StartsWith("ResponseCard(R) AW")) Then
                            _RCAWReceivers.Add(oDevice)
                        End If
                        If oDevice.Disabled Then
                            ' A disabled receiver is skipped, so later receivers are still
                            ' built and hooked up.
                            Continue For
                        End If
                        ' Only enabled receivers reach the main list and get the six forwarding
                        ' handlers attached.
                        _Receivers.Add(oDevice)
                        AddHandler oDevice.Response, NewResponseHandler
                        AddHandler oDevice.MultiDigitResponse, NewMultiDigitResponseHandler
                        AddHandler oDevice.Feedback, NewFeedbackHandler
                        AddHandler oDevice.UserData, NewUserDataHandler
                        AddHandler oDevice.TestData, NewTestDataHandler
                        AddHandler oDevice.PresentationData, NewPresentationDataHandler

                    End If
                Next
            Catch ex As Exception
                _Initialized = False
                Return False
            Finally
                ' make the adapter inaccessible again.
                oLock.Release()
            End Try
        End If
        ' This line is also reached with zero receivers.
        ' True therefore does not mean any receiver was found.
        _Initialized = True

        Return _Initialized

    End Function

#End Region

#Region " === Device check engine                                                  ================"
    ''' <summary>
    ''' Fills _ReceiversDetected through its ByRef argument. On any status other than FT_OK the
    ''' count is forced to 0, so Initialize builds nothing.
    ''' </summary>
    Private Sub CheckDevices()

        FT_Status = FT_GetNumberOfDevices(_ReceiversDetected, vbNullChar, &H80000000)

        If (FT_Status <> FT_OK) Then
            _ReceiversDetected = 0
        End If

    End Sub
#End Region

#Region " === Receiver post data to delegate handler                               ================"

    ''' <summary>
    ''' Each forwarding method below swaps the sender object for its SerialNumber and re-raises the
    ''' matching public event with the remaining arguments unchanged.
    ''' </summary>
    Private Sub Responses(ByRef Sender As iReceiver, _
                         ByVal DeviceId As String, _
                         ByVal Response As String)

        RaiseEvent Response(Sender.SerialNumber, DeviceId, Response)

    End Sub

    Private Sub MultiDigitResponses(ByRef Sender As iReceiver, _
                         ByVal DeviceId As String, _
                         ByVal Response As String)

        RaiseEvent MultiDigitResponse(Sender.SerialNumber, DeviceId, Response)

    End Sub

    Private Sub Feedbacks(ByRef Sender As iReceiver, _
                         ByVal DeviceId As String, _
                         ByVal Feedback As String)

        RaiseEvent Feedback(Sender.SerialNumber, DeviceId, Feedback)

    End Sub

    ''' <summary>
    ''' The Control argument is received but not passed on, because the public UserData event has no
    ''' slot for it.
    ''' </summary>
    Private Sub UserDatas(ByRef Sender As iReceiver, _
                          ByVal DeviceId As String, _
                          ByVal Control As String, _
                          ByVal FName As String, _
                          ByVal LName As String, _
                          ByVal UserInfo As String)

        RaiseEvent UserData(Sender.SerialNumber, DeviceId, FName, LName, UserInfo)

    End Sub

    Private Sub TestDatas(ByRef Sender As iReceiver, _
                          ByVal DeviceID As String, _
                          ByVal Control As String, _
                          ByVal Data As String())

        RaiseEvent TestData(Sender.SerialNumber, DeviceID, Control, Data)

    End Sub

    Private Sub PresentationDatas(ByRef Sender As iReceiver, _
                                  ByVal DeviceID As String, _
                                  ByVal Command As String)

        RaiseEvent PresentationData(Sender.SerialNumber, DeviceID, Command)

    End Sub
#End Region

#Region " === Initialization / Reset Functions                                     ================"

    ''' <summary>
    ''' Only counts attached devices. No receiver objects exist until Refresh runs Initialize.
    ''' </summary>
    Public Sub New()

        FT_Status = FT_GetNumberOfDevices(_ReceiversDetected, vbNullChar, &H80000000)

    End Sub

    ''' <summary>
    ''' Stops any open poll and closes every open receiver, then rebuilds both lists from the
    ''' devices attached now. It is also the way back after Shutdown, since Initialize recreates the
    ''' list that Shutdown set to Nothing.
    ''' </summary>
    Public Sub Refresh()

        If _Receivers IsNot Nothing Then
            If _Receivers.Count > 0 Then
                If _PollOpen Then
                    EndPolling()
                End If
                Dim oDevice As iReceiver
                For i As Integer = 0 To _Receivers.Count - 1
                    oDevice = _Receivers(i)
                    If (oDevice.IsOpen()) Then
                        oDevice.Close()
                    End If
                    oDevice = Nothing
                Next
            End If
        End If

        Initialize()

    End Sub

#End Region

#Region " === Polling Start / Stop Funtions                                        ===== "

    ''' <summary>
    ''' Unlike the other start calls, this one takes no semaphore and catches nothing per receiver.
    ''' If one receiver throws, the exception reaches the caller and _PollOpen stays as it was.
    ''' </summary>
    Public Sub StartPolling()

        If _Receivers IsNot Nothing Then
            If _Receivers.Count > 0 Then
                For Each oDevice As iReceiver In _Receivers
                    oDevice.StartPolling()
                Next
                _PollOpen = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes the flag to every listed receiver without the semaphore and without changing
    ''' _PollOpen.
    ''' </summary>
    Public Sub ToggleTestStart(ByVal bShouldAllow As Boolean)
        If _Receivers IsNot Nothing Then
            If _Receivers.Count > 0 Then
                For Each oDevice As iReceiver In _Receivers
                    oDevice.ToggleTestStart(bShouldAllow)
                Next
            End If
        End If
    End Sub

    Public Sub StartUserDataPolling()

        ' User-data polling always runs with no advanced mode, so any earlier AdvReceiveMode
        ' choice is dropped here.
        _AdvReceiveMode = AdvancedReceiverModes.None
        If _Receivers IsNot Nothing Then
            If _Receivers.Count > 0 Then
                Try
                    ' The semaphore is held for the whole loop, so no other locked call can run
                    ' against the devices between one receiver's start and the next.
                    oLock.WaitOne()
                    For Each oDevice As iReceiver In _Receivers
                        Try
                            oDevice.StartUserDataPolling()
                        Catch dex As Exception
                            Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, "Receiver " & oDevice.SerialNumber & " failed to start user-data polling", dex)
                        End Try
                    Next
                Catch ex As Exception
                Finally
                    oLock.Release()
                End Try
                ' This is set even when a receiver threw, so EndPolling still reaches the
                ' receivers that started; the error is logged, not passed to the caller.
                _PollOpen = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Passes the same answer string to every receiver. A failing receiver is logged and the loop
    ''' goes on, and _PollOpen is set afterwards whatever happened.
    ''' </summary>
    Public Sub StartCorrectPolling(ByVal sAnswers As String)

        If _Receivers IsNot Nothing Then
            If _Receivers.Count > 0 Then
                Try
                    oLock.WaitOne()
                    For Each oDevice As iReceiver In _Receivers
                        Try
                            oDevice.StartCorrectPolling(sAnswers)
                        Catch dex As Exception
                            Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, "Receiver " & oDevice.SerialNumber & " failed to start polling", dex)
                        End Try
                    Next
                Catch ex As Exception
                Finally
                    oLock.Release()
                End Try
                _PollOpen = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ends polling on every listed receiver under the semaphore. _PollOpen is cleared even if some
    ''' receivers threw, because those errors are only logged.
    ''' </summary>
    Public Sub EndPolling()
        If _Receivers IsNot Nothing Then
            If _Receivers.Count > 0 Then
                Try
                    oLock.WaitOne()
                    For Each oDevice As iReceiver In _Receivers
                        Try
                            oDevice.EndPolling()
                        Catch dex As Exception
                            Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, "Receiver " & oDevice.SerialNumber & " failed to end polling", dex)
                        End Try
                    Next
                Catch ex As Exception
                Finally
                    oLock.Release()
                End Try
                _PollOpen = False
            End If
        End If
    End Sub

    Public ReadOnly Property IsPolling() As Boolean
        Get
            Return _PollOpen
        End Get
    End Property

#End Region

#Region " === Shutdown everything. Must be called when login is about to be exitted ===== "

    ''' <summary>
    ''' Once this has run, _Receivers is Nothing, so the polling calls do nothing and ReceiverCount
    ''' returns 0 until Refresh builds the list again.
    ''' </summary>
    Public Sub Shutdown()
        If _Receivers IsNot Nothing Then
            If _Receivers.Count > 0 Then
                If (_PollOpen) Then
                    EndPolling()
                End If
                ' Always closes and removes the first entry, so the loop ends when the list is
                ' empty, with no index shifting as items go.
                Do While _Receivers.Count > 0
                    If (_Receivers.Item(0).IsOpen) Then
                        _Receivers.Item(0).Close()
                    End If
                    _Receivers.RemoveAt(0)
                Loop
            End If
            _Receivers.Clear()
            _Receivers = Nothing
        End If
    End Sub

#End Region

#Region " === Accessible Properties                                                ===== "
    ''' <summary>
    ''' Returns the live list typed as IEnumerable, so callers see later changes made by Refresh,
    ''' and they see Nothing after Shutdown.
    ''' </summary>
    Public ReadOnly Property Receivers() As IEnumerable(Of iReceiver)
        Get
            Return _Receivers
        End Get
    End Property

    Public ReadOnly Property RCAWReceivers() As List(Of iReceiver)
        Get
            Return _RCAWReceivers
        End Get
    End Property


    Public ReadOnly Property Receiver(ByVal Index As Integer) As iReceiver
        Get
            ' An index outside 0 to Count - 1 gives Nothing rather than an exception.
            If (Index >= 0 AndAlso Index < _Receivers.Count()) Then
                Return _Receivers(Index)
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ReceiverCount() As Integer
        Get
            If (_Receivers Is Nothing) Then
                Return 0
            End If
            Return _Receivers.Count
        End Get
    End Property
#End Region

#Region " === Housekeeping Procedures - Testing, Debugging, etc.                   ===== "

    '=====================================================================================
    '====  Procedures Begin here.                                                    =====
    '=====================================================================================

    Public Sub SendTestStartResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal iTestStartMode As LorvoniaHID.HIDDevice.TestStartMode, ByVal DeviceIndex As Integer)
        ' Indexes 0 to 36 give a 37-byte frame. Every send method below fills bytes 0 to 35, ends
        ' with 3 at index 35, and leaves index 36 at zero.
        Dim Message(36) As Byte

        Message(0) = &H2
        Message(1) = Asc("T")
        For i As Integer = 0 To 5
            ' DeviceID must have at least six characters, each with a code below 256, or Chars or
            ' CByte throws.
            Message(i + 2) = CByte(AscW(DeviceID.Chars(i)))
        Next

        Message(8) = &HF1 '241

        ' The start mode fills the top two bits, the user-ID input fills bits 4 and 5, the version
        ' input fills bits 2 and 3, and high stakes and wipe fill bits 0 and 1. For example, start
        ' mode 1, high stakes, user input 2 and version input 1 give 64 + 1 + 32 + 4 = 101. A sum
        ' above 255 throws OverflowException under VB's default checked arithmetic.
        Message(9) = iTestStartMode * &H40
        If bHighStakes Then Message(9) += CType(1, Byte)
        If bWipe Then Message(9) += CType(2, Byte)

        Message(9) += iUserIDInput * &H10 + iVersionInput * &H4
        ' The student-ID mode uses the top two bits and the results mode starts at bit 2. The
        ' version prompt is bit 5, bit 4 is set on every frame, name verify is bit 1 and timed is
        ' bit 0.
        Message(10) = iStudentIDMode * &H40 + iResultsMode * &H4
        If bVersionPrompt Then Message(10) += &H20
        Message(10) += &H10
        If bNameVerify Then Message(10) += &H2
        If bTimed Then Message(10) += &H1

        ' Writes DeviceIndex as six ASCII digits, from last to first, into bytes 11 to 16. For
        ' example, 42 becomes "000042", and digits above the sixth are dropped.
        For i As Integer = 5 To 0 Step -1
            Message(i + 11) = CByte(48 + DeviceIndex Mod 10)
            DeviceIndex = Int(DeviceIndex / 10)
        Next

        'low three 0 to 5, high order 0 to 9

        Message(17) = CByte(Int(iTotalSeconds / 36000) + Asc("0"))
        ' Bytes 17 to 22 hold the time as ASCII digits in hours-minutes-seconds order. For 3725
        ' seconds: 3725/36000 → 0, 3725/3600 → 1 Mod 10 = 1, /600 → 6 Mod 6 = 0, /60 → 62 Mod 10 =
        ' 2, /10 → 372 Mod 6 = 0, 3725 Mod 10 = 5, which gives "010205". The leading digit is not
        ' wrapped, so it stays a digit only below 360000 seconds.
        Message(18) = CByte(CInt(Int(iTotalSeconds / 3600) Mod 10) + Asc("0"))
        Message(19) = CByte(CInt(Int(iTotalSeconds / 600) Mod 6) + Asc("0"))
        Message(20) = CByte(CInt(Int(iTotalSeconds / 60) Mod 10) + Asc("0"))
        Message(21) = CByte(CInt(Int(iTotalSeconds / 10) Mod 6) + Asc("0"))
        Message(22) = CByte(CInt(Int(iTotalSeconds) Mod 10) + Asc("0"))

        ' Fills bytes 23 to 35 with spaces. Index 35 is then overwritten by the closing 3.
        For i As Integer = 0 To 12
            Message(23 + i) = 32
        Next

        Message(35) = 3

        SendMessage(Message)
    End Sub
    ''' <summary>
    ''' Same frame as the start response, except that byte 9's top bits carry only whether the
    ''' version was accepted (64 or 0), and bytes 11 to 13 hold the question count before the time.
    ''' </summary>
    Public Sub SendTestVersionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal bVersionAccepted As Boolean, ByVal TotalQuestions As Integer)
        Dim Message(36) As Byte

        Message(0) = &H2
        Message(1) = Asc("T")
        For i As Integer = 0 To 5
            Message(i + 2) = CByte(AscW(DeviceID.Chars(i)))
        Next

        Message(8) = &HF2 '242

        If bVersionAccepted Then
            Message(9) = &H40
        Else
            Message(9) = 0
        End If
        If bHighStakes Then Message(9) += CType(1, Byte)
        If bWipe Then Message(9) += CType(2, Byte)

        Message(9) += iUserIDInput * &H10 + iVersionInput * &H4
        Message(10) = iStudentIDMode * &H40 + iResultsMode * &H4
        If bVersionPrompt Then Message(10) += &H20
        Message(10) += &H10
        If bNameVerify Then Message(10) += &H2
        If bTimed Then Message(10) += &H1

        ' Three ASCII digits of TotalQuestions. For example, 125 becomes '1','2','5'. The hundreds
        ' digit is not wrapped, so counts above 999 give a byte past '9'.
        Message(11) = CByte(Int(TotalQuestions / 100) + Asc("0"))
        Message(12) = CByte(CInt(Int(TotalQuestions / 10) Mod 10) + Asc("0"))
        Message(13) = CByte(CInt(TotalQuestions Mod 10) + Asc("0"))

        ' The same six time digits as in the start response, moved to bytes 14 to 19 because the
        ' question count takes 11 to 13.
        Message(14) = CByte(Int(iTotalSeconds / 36000) + Asc("0"))
        Message(15) = CByte(CInt(Int(iTotalSeconds / 3600) Mod 10) + Asc("0"))
        Message(16) = CByte(CInt(Int(iTotalSeconds / 600) Mod 6) + Asc("0"))
        Message(17) = CByte(CInt(Int(iTotalSeconds / 60) Mod 10) + Asc("0"))
        Message(18) = CByte(CInt(Int(iTotalSeconds / 10) Mod 6) + Asc("0"))
        Message(19) = CByte(CInt(Int(iTotalSeconds) Mod 10) + Asc("0"))

        For i As Integer = 0 To 15
            Message(20 + i) = 32
        Next

        Message(35) = 3

        SendMessage(Message)
    End Sub
    ''' <summary>
    ''' Has the same layout as the version response, with the top bits of byte 9 showing whether the
    ''' user ID was accepted.
    ''' </summary>
    Public Sub SendTestUserIDVerifyResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal bUserIDAccepted As Boolean, ByVal TotalQuestions As Integer)
        Dim Message(36) As Byte

        Message(0) = &H2
        Message(1) = Asc("T")
        For i As Integer = 0 To 5
            Message(i + 2) = CByte(AscW(DeviceID.Chars(i)))
        Next

        Message(8) = &HF3 '243

        If bUserIDAccepted Then
            Message(9) = &H40
        Else
            Message(9) = 0
        End If
        If bHighStakes Then Message(9) += CType(1, Byte)
        If bWipe Then Message(9) += CType(2, Byte)

        Message(9) += iUserIDInput * &H10 + iVersionInput * &H4
        Message(10) = iStudentIDMode * &H40 + iResultsMode * &H4
        If bVersionPrompt Then Message(10) += &H20
        Message(10) += &H10
        If bNameVerify Then Message(10) += &H2
        If bTimed Then Message(10) += &H1

        Message(11) = CByte(Int(TotalQuestions / 100) + Asc("0"))
        Message(12) = CByte(CInt(Int(TotalQuestions / 10) Mod 10) + Asc("0"))
        Message(13) = CByte(CInt(TotalQuestions Mod 10) + Asc("0"))

        Message(14) = CByte(Int(iTotalSeconds / 36000) + Asc("0"))
        Message(15) = CByte(CInt(Int(iTotalSeconds / 3600) Mod 10) + Asc("0"))
        Message(16) = CByte(CInt(Int(iTotalSeconds / 600) Mod 6) + Asc("0"))
        Message(17) = CByte(CInt(Int(iTotalSeconds / 60) Mod 10) + Asc("0"))
        Message(18) = CByte(CInt(Int(iTotalSeconds / 10) Mod 6) + Asc("0"))
        Message(19) = CByte(CInt(Int(iTotalSeconds) Mod 10) + Asc("0"))

        For i As Integer = 0 To 15
            Message(20 + i) = 32
        Next

        Message(35) = 3

        SendMessage(Message)
    End Sub
    ''' <summary>
    ''' The description takes bytes 11 to 34, so it may be at most 24 bytes long. Shorter text is
    ''' padded with spaces.
    ''' </summary>
    Public Sub SendTestDescriptionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTestStartMode As LorvoniaHID.HIDDevice.TestStartMode, ByVal Description As Byte())
        Dim Message(36) As Byte

        Message(0) = &H2
        Message(1) = Asc("T")
        For i As Integer = 0 To 5
            Message(i + 2) = CByte(AscW(DeviceID.Chars(i)))
        Next

        Message(8) = &HF5 '245

        Message(9) = iTestStartMode * &H40
        If bHighStakes Then Message(9) += CType(1, Byte)
        If bWipe Then Message(9) += CType(2, Byte)

        Message(9) += iUserIDInput * &H10 + iVersionInput * &H4
        Message(10) = iStudentIDMode * &H40 + iResultsMode * &H4
        If bVersionPrompt Then Message(10) += &H20
        Message(10) += &H10
        If bNameVerify Then Message(10) += &H2
        If bTimed Then Message(10) += &H1

        For i As Integer = 0 To Description.Length - 1
            Message(11 + i) = Description(i)
        Next
        'pad out the unused part of the description
        For i As Integer = Description.Length To 23
            Message(11 + i) = 32
        Next

        Message(35) = 3

        SendMessage(Message)
    End Sub
    ''' <summary>
    ''' Same layout as the version response, but byte 9's top bits carry the start mode, as in the
    ''' start response.
    ''' </summary>
    Public Sub SendTestInfoResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal iTestStartMode As LorvoniaHID.HIDDevice.TestStartMode, ByVal TotalQuestions As Integer)
        Dim Message(36) As Byte

        Message(0) = &H2
        Message(1) = Asc("T")
        For i As Integer = 0 To 5
            Message(i + 2) = CByte(AscW(DeviceID.Chars(i)))
        Next

        Message(8) = &HF4 '244

        Message(9) = iTestStartMode * &H40
        If bHighStakes Then Message(9) += CType(1, Byte)
        If bWipe Then Message(9) += CType(2, Byte)

        Message(9) += iUserIDInput * &H10 + iVersionInput * &H4
        Message(10) = iStudentIDMode * &H40 + iResultsMode * &H4
        If bVersionPrompt Then Message(10) += &H20
        Message(10) += &H10
        If bNameVerify Then Message(10) += &H2
        If bTimed Then Message(10) += &H1

        Message(11) = CByte(Int(TotalQuestions / 100) + Asc("0"))
        Message(12) = CByte(Int(TotalQuestions / 10) Mod 10 + Asc("0"))
        Message(13) = CByte(TotalQuestions Mod 10 + Asc("0"))

        Message(14) = CByte(Int(iTotalSeconds / 36000) + Asc("0"))
        Message(15) = CByte(CInt(Int(iTotalSeconds / 3600) Mod 10) + Asc("0"))
        Message(16) = CByte(CInt(Int(iTotalSeconds / 600) Mod 6) + Asc("0"))
        Message(17) = CByte(CInt(Int(iTotalSeconds / 60) Mod 10) + Asc("0"))
        Message(18) = CByte(CInt(Int(iTotalSeconds / 10) Mod 6) + Asc("0"))
        Message(19) = CByte(CInt(Int(iTotalSeconds) Mod 10) + Asc("0"))

        For i As Integer = 0 To 15
            Message(20 + i) = 32
        Next

        Message(35) = 3

        SendMessage(Message)
    End Sub
    ''' <summary>
    ''' Sends one 25-byte slice of Data as a numbered block in bytes 10 to 34.
    ''' </summary>
    Public Sub SendTestBlock(ByVal DeviceID As String, ByVal iBlock As Integer, ByVal Data As Byte())
        Dim Message(36) As Byte

        Message(0) = &H2
        Message(1) = Asc("T")
        For i As Integer = 0 To 5
            Message(i + 2) = CByte(AscW(DeviceID.Chars(i)))
        Next

        Message(8) = 135

        ' The block number wraps at 128. The wrapped number is used both for the label and for the
        ' data offset, so block 130 resends the slice at offset 50.
        iBlock = iBlock Mod 128

        ' Adding 128 sets the high bit on every block label, so a label byte runs from 128 to 255.
        Message(9) = iBlock + &H80

        Dim iRemainingData As Integer

        ' Takes at most 25 bytes from offset iBlock * 25. With 60 bytes of data, block 2 copies
        ' bytes 50 to 59, then pads with 15 spaces. The block has to start inside Data.
        iRemainingData = Data.Length - iBlock * 25
        If iRemainingData > 25 Then iRemainingData = 25

        For i As Integer = 0 To iRemainingData - 1
            Message(10 + i) = Data(i + iBlock * 25)
        Next

        For i As Integer = iRemainingData To 24
            Message(10 + i) = 32
        Next

        Message(35) = 3

        SendMessage(Message)
    End Sub
    Public Sub SendTestResults(ByVal DeviceID As String, ByVal sLine1 As Byte(), ByVal sLine2 As Byte())
        Dim Message(36) As Byte

        Message(0) = &H2
        Message(1) = Asc("T")
        For i As Integer = 0 To 5
            Message(i + 2) = CByte(AscW(DeviceID.Chars(i)))
        Next

        Message(8) = &HF6 '246

        Dim iLength As Integer

        iLength = sLine1.Length
        If iLength > 16 Then iLength = 16

        For i As Integer = 0 To iLength - 1
            Message(9 + i) = sLine1(i)
        Next
        ' This padding reaches index 25, which the line-2 copy and padding below then overwrite.
        For i As Integer = iLength To 16
            Message(9 + i) = 32
        Next

        iLength = sLine2.Length
        If iLength > 10 Then iLength = 10

        For i As Integer = 0 To iLength - 1
            Message(25 + i) = sLine2(i)
        Next
        For i As Integer = iLength To 9
            Message(25 + i) = 32
        Next

        Message(35) = 3

        SendMessage(Message)
    End Sub

    ''' <summary>
    ''' Queues the same frame on each listed receiver whose Version, read with Val, is at least 4.7,
    ''' and returns True as an Object if any receiver got it. Val reads "4.10" as 4.1, which is
    ''' below 4.7. Each list item is treated as an FTDIReceiver. The send methods above ignore the
    ''' result, so a frame that no receiver accepts is dropped silently.
    ''' </summary>
    Public Function SendMessage(ByVal Msg As Byte()) As Object
        Dim Receiver As FTDIReceiver
        Dim bSent As Boolean = False

        For Each Receiver In _Receivers
            If Val(Receiver.Version) >= 4.7 Then
                Receiver.AddMessage(Msg)
                bSent = True
            End If
        Next

        Return bSent

    End Function


#End Region

End Class

' Stand-in for the receivers' HID driver (LorvoniaHID.HIDDevice): one object drives every HID receiver plugged in through StandInReceiver.
Public Class HIDDevice

    ''' <summary>Polling-mode code that lets keypads start a test (the code of the test message it enables).</summary>
    Public Const NXT_TEST_QUESTION_ENABLED As Integer = 129
    ''' <summary>Receive-mode bit for single-digit test data.</summary>
    Public Const recvSingleDigitTestData As Integer = 256

    Public Enum StudentIDMode
        NoTest = 0
        AllTests = 1
    End Enum

    Public Enum ResultsMode
        NoResults = 0
        PerQuestionConfirmation = 1
        AutoProgression = 2
    End Enum

    Public Enum UserIDInput
        Alphanumeric = 2
        Numeric = 3
    End Enum

    Public Enum VersionInput
        NotRequired = 0
    End Enum

    Public Enum TestStartMode
        UnknownDevice = 0
        KnownDevice = 1
        ClearDevice = 2
    End Enum

    Public Event Response(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event AlphaData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event MultiDigitData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event QuestionData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event IDData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event UserData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event PresentationData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event SingleDigitTestData(ByVal sender As Object, ByVal e As HIDResponseEventArgs)
    Public Event NXTTestBlock(ByVal sender As Object, ByVal e As NXTTestResponseEventArgs)
    Public Event NXTTestMessage(ByVal sender As Object, ByVal e As NXTTestResponseEventArgs)
    Public Event NXTTestResponse(ByVal sender As Object, ByVal e As NXTTestResponseEventArgs)
    Public Event NXTTestSend(ByVal sender As Object, ByVal e As NXTTestResponseEventArgs)
    Public Event HeartBeat(ByVal ErrorCode As String, ByVal SerialNumber As String)
    Public Event ReceivedData(ByVal sender As Object, ByVal Data() As Byte)
    Public Event SentData(ByVal sender As Object, ByVal Data() As Byte)

    Private oAvailable As New List(Of StandInReceiver)
    Private oUnknown As New List(Of StandInReceiver)
    Private cXRMap() As Char
    Private cNXTMap() As Char

    Public Function Initialize(ByVal key As String) As Integer
        Return 1
    End Function

    Public Sub SetCharacterMaps(ByVal xrMap() As Char, ByVal nxtMap() As Char)
        cXRMap = xrMap
        cNXTMap = nxtMap
    End Sub

    ''' <summary>Lists the plugged receivers; returns how many of them this driver knows.</summary>
    Public Function Enumerate() As Integer
        Dim all = StandInReceiver.Plugged
        oAvailable = all.FindAll(Function(r) r.Known)
        oUnknown = all.FindAll(Function(r) Not r.Known)
        Return oAvailable.Count
    End Function

    Public Function UnknownDeviceCount() As Integer
        Return oUnknown.Count
    End Function

    Public Function UnknownDevice(ByVal index As Integer) As String
        Return oUnknown(index).SerialNumber
    End Function

    Public Function AvailableDevices(ByVal index As Integer) As String
        Return oAvailable(index).SerialNumber
    End Function

    ''' <summary>0 when connected; 1 when the receiver is gone or held by another driver object.</summary>
    Public Function ConnectToHID(ByVal serial As String) As Integer
        Dim r = StandInReceiver.Find(serial)
        If r Is Nothing OrElse Not r.Known OrElse (r.Owner IsNot Nothing AndAlso r.Owner IsNot Me) Then Return 1
        r.Owner = Me
        Return 0
    End Function

    Public Sub Disconnect(ByVal serial As String)
        Dim r = Connected(serial)
        If r IsNot Nothing Then
            r.Polling = False
            r.Owner = Nothing
        End If
    End Sub

    Public Sub Clear()
        For Each r In StandInReceiver.Plugged.FindAll(Function(x) x.Owner Is Me)
            Disconnect(r.SerialNumber)
        Next
    End Sub

    Private Function Connected(ByVal serial As String) As StandInReceiver
        Dim r = StandInReceiver.Find(serial)
        If r IsNot Nothing AndAlso r.Owner Is Me Then Return r
        Return Nothing
    End Function

    Public Function GetRFChannel(ByVal serial As String) As String
        Dim r = Connected(serial)
        Return If(r Is Nothing, "", r.Channel)
    End Function

    Public Sub SetRFChannel(ByVal serial As String, ByVal channel As String)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.Channel = channel
    End Sub

    Public Sub StartPolling(ByVal serial As String)
        Dim r = Connected(serial)
        If r IsNot Nothing Then
            r.ValidKeys = Nothing
            r.Polling = True
        End If
    End Sub

    Public Sub StartCorrectPolling(ByVal valid As String, ByVal serial As String)
        Dim r = Connected(serial)
        If r IsNot Nothing Then
            r.ValidKeys = valid
            r.Polling = True
        End If
    End Sub

    Public Sub StopPolling(ByVal serial As String)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.Polling = False
    End Sub

    Public Sub EndCorrectPolling(ByVal serial As String)
        StopPolling(serial)
    End Sub

    Public Sub ModifyPolling(ByVal serial As String, ByVal mode As Integer, ByVal enable As Boolean)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.PollingModes(mode) = enable
    End Sub

    Public Sub SetReceiveMode(ByVal serial As String, ByVal mode As Integer)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.ReceiveMode = mode
    End Sub

    Public Sub SetAdvReceiveMode(ByVal serial As String, ByVal mode As Integer)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.AdvReceiveMode = mode
    End Sub

    Public Sub SetZeroBased(ByVal serial As String, ByVal value As Boolean)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.ZeroBased = value
    End Sub

    Public Sub SetAllowDuplicates(ByVal serial As String, ByVal value As Boolean)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.AllowDuplicates = value
    End Sub

    Public Overloads Function [GetType](ByVal serial As String) As String
        Dim r = Connected(serial)
        Return If(r Is Nothing, "", r.Type)
    End Function

    Public Function GetUserArea(ByVal serial As String) As String
        Dim r = Connected(serial)
        Return If(r Is Nothing, "", r.UserArea)
    End Function

    Public Function GetVersion(ByVal serial As String) As String
        Dim r = Connected(serial)
        Return If(r Is Nothing, "", r.Version)
    End Function

    Public Function GetLicenseData(ByVal serial As String) As Byte()
        Dim r = Connected(serial)
        Return If(r Is Nothing, Nothing, r.LicenseData)
    End Function

    Public Sub SetLicenseData(ByVal serial As String, ByVal license() As Byte)
        Dim r = Connected(serial)
        If r IsNot Nothing Then r.LicenseData = license
    End Sub

#Region "Test frames (STX 'T' keypad-ID command ... ETX), queued on every connected receiver"
    Public Sub SendTestStartResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As StudentIDMode, ByVal iResultsMode As ResultsMode, ByVal iUserIDInput As UserIDInput, ByVal iVersionInput As VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal iTestStartMode As TestStartMode, ByVal DeviceIndex As Integer)
        Dim f = TestFrame(DeviceID, 241, iTestStartMode, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe)
        Put(f, 11, (DeviceIndex Mod 1000000).ToString("000000") & Duration(iTotalSeconds))
        Send(f)
    End Sub

    Public Sub SendTestVersionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As StudentIDMode, ByVal iResultsMode As ResultsMode, ByVal iUserIDInput As UserIDInput, ByVal iVersionInput As VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal bVersionAccepted As Boolean, ByVal TotalQuestions As Integer)
        Dim f = TestFrame(DeviceID, 242, If(bVersionAccepted, 1, 0), bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe)
        Put(f, 11, TotalQuestions.ToString("000") & Duration(iTotalSeconds))
        Send(f)
    End Sub

    Public Sub SendTestUserIDVerifyResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As StudentIDMode, ByVal iResultsMode As ResultsMode, ByVal iUserIDInput As UserIDInput, ByVal iVersionInput As VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal bUserIDAccepted As Boolean, ByVal TotalQuestions As Integer)
        Dim f = TestFrame(DeviceID, 243, If(bUserIDAccepted, 1, 0), bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe)
        Put(f, 11, TotalQuestions.ToString("000") & Duration(iTotalSeconds))
        Send(f)
    End Sub

    Public Sub SendTestInfoResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As StudentIDMode, ByVal iResultsMode As ResultsMode, ByVal iUserIDInput As UserIDInput, ByVal iVersionInput As VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal iTestStartMode As TestStartMode, ByVal TotalQuestions As Integer)
        Dim f = TestFrame(DeviceID, 244, iTestStartMode, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe)
        Put(f, 11, TotalQuestions.ToString("000") & Duration(iTotalSeconds))
        Send(f)
    End Sub

    Public Sub SendTestDescriptionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As StudentIDMode, ByVal iResultsMode As ResultsMode, ByVal iUserIDInput As UserIDInput, ByVal iVersionInput As VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTestStartMode As TestStartMode, ByVal Description() As Byte)
        Dim f = TestFrame(DeviceID, 245, iTestStartMode, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe)
        Array.Copy(Description, 0, f, 11, Math.Min(Description.Length, 24))
        Send(f)
    End Sub

    Public Sub SendTestBlock(ByVal DeviceID As String, ByVal iBlock As Integer, ByVal Data() As Byte)
        Dim f = TestFrame(DeviceID, 135)
        iBlock = iBlock Mod 128
        f(9) = CByte(iBlock + 128)
        Array.Copy(Data, iBlock * 25, f, 10, Math.Max(0, Math.Min(25, Data.Length - iBlock * 25)))
        Send(f)
    End Sub

    Public Sub SendTestResults(ByVal DeviceID As String, ByVal sLine1() As Byte, ByVal sLine2() As Byte)
        Dim f = TestFrame(DeviceID, 246)
        Array.Copy(sLine1, 0, f, 9, Math.Min(sLine1.Length, 16))
        Array.Copy(sLine2, 0, f, 25, Math.Min(sLine2.Length, 10))
        Send(f)
    End Sub

    ''' <summary>Bytes 9 and 10 carry the test settings as two-bit fields and flags.</summary>
    Private Function TestFrame(ByVal deviceId As String, ByVal command As Byte, Optional ByVal high As Integer = 0, Optional ByVal versionPrompt As Boolean = False, Optional ByVal highStakes As Boolean = False, Optional ByVal studentId As Integer = 0, Optional ByVal results As Integer = 0, Optional ByVal userId As Integer = 0, Optional ByVal version As Integer = 0, Optional ByVal nameVerify As Boolean = False, Optional ByVal timed As Boolean = False, Optional ByVal wipe As Boolean = False) As Byte()
        Dim f(35) As Byte
        For i As Integer = 9 To 34
            f(i) = 32
        Next
        f(0) = 2
        f(1) = AscW("T"c)
        Put(f, 2, deviceId.Substring(0, 6))
        f(8) = command
        If command <> 135 AndAlso command <> 246 Then
            f(9) = CByte(high * &H40 + userId * &H10 + version * 4 + If(wipe, 2, 0) + If(highStakes, 1, 0))
            f(10) = CByte(studentId * &H40 + If(versionPrompt, &H20, 0) + &H10 + results * 4 + If(nameVerify, 2, 0) + If(timed, 1, 0))
        End If
        f(35) = 3
        Return f
    End Function

    Private Shared Function Duration(ByVal seconds As Integer) As String
        Return String.Format("{0:00}{1:00}{2:00}", seconds \ 3600, (seconds \ 60) Mod 60, seconds Mod 60)
    End Function

    Private Shared Sub Put(ByVal f() As Byte, ByVal start As Integer, ByVal text As String)
        Dim b = System.Text.Encoding.ASCII.GetBytes(text)
        Array.Copy(b, 0, f, start, b.Length)
    End Sub

    Private Sub Send(ByVal frame() As Byte)
        For Each r In StandInReceiver.Plugged.FindAll(Function(x) x.Owner Is Me)
            r.SentFrames.Add(frame)
            RaiseEvent SentData(Me, frame)
        Next
    End Sub
#End Region

    ''' <summary>Raises the event for data a connected receiver passed up.</summary>
    Friend Sub Deliver(ByVal kind As HIDData, ByVal e As EventArgs)
        Select Case kind
            Case HIDData.Response : RaiseEvent Response(Me, e)
            Case HIDData.AlphaData : RaiseEvent AlphaData(Me, e)
            Case HIDData.MultiDigitData : RaiseEvent MultiDigitData(Me, e)
            Case HIDData.QuestionData : RaiseEvent QuestionData(Me, e)
            Case HIDData.IDData : RaiseEvent IDData(Me, e)
            Case HIDData.UserData : RaiseEvent UserData(Me, e)
            Case HIDData.PresentationData : RaiseEvent PresentationData(Me, e)
            Case HIDData.SingleDigitTestData : RaiseEvent SingleDigitTestData(Me, e)
            Case HIDData.NXTTestBlock : RaiseEvent NXTTestBlock(Me, e)
            Case HIDData.NXTTestMessage : RaiseEvent NXTTestMessage(Me, e)
            Case HIDData.NXTTestResponse : RaiseEvent NXTTestResponse(Me, e)
            Case HIDData.NXTTestSend : RaiseEvent NXTTestSend(Me, e)
        End Select
    End Sub
End Class

Public Enum ReceiveModes
    ''' <summary>Lets status-1 (legacy key) responses through; the single-digit test data bit.</summary>
    TESTMODE = 256
End Enum

' Wraps a PulseReceiver, passing its events on as this class's own events, each tagged with the
' receiver's serial number, and turns the stored mode settings into polling requests. Callers set
' AdvancedReceiveMode, AllowedAttempts and AllowDuplicates, then call StartCorrectPolling or
' StartSelfPacedPolling. Those calls set isTesting, and the self-paced call also sets testDef.
' Receiver_Response reads that state to choose between TestResponse and Response or
' MultiDigitResponse. Alpha-style answers are converted character by character before being
' raised, and EndPolling clears the testing state.
Imports EvdeVio
Imports CYVIRO
Friend Class TTPulseReceiver
    Private WithEvents _receiver As PulseReceiver
    Event Response(ReceiverID As String, DeviceId As String, Response As String)
    Event PresentationData(ReceiverID As String, DeviceId As String, Response As String)
    Event MultiDigitResponse(ReceiverID As String, DeviceId As String, Response As String)
    Event Feedback(ReceiverID As String, DeviceID As String, Feedback As String)
    Event UserData(ReceiverID As String, Deviceid As String, FName As String, LName As String, UserInfo As String)
    Public Event TestResponse(ReceiverID As String, DeviceID As String, Question As Integer, Response As String)
    Event Removed(sender As TTPulseReceiver)

    Private iReceiveMode As Integer = 0
    Private iAdvancedReceiveMode As Integer = 0
    Private bZeroBased As Boolean
    Private bAllowDuplicates As Boolean

    Sub New(receiver As PulseReceiver)
        _receiver = receiver
    End Sub

    Public Sub ShutdownClickers()
        If _receiver IsNot Nothing Then
            _receiver.ShutdownClickers()
        End If
    End Sub
    Public ReadOnly Property Version As String
        Get
            ' Expects a firmware string with at least two dot-separated numeric parts. The major
            ' part is reduced by one, and the minor part is shown as hex padded to two digits, so
            ' "2.10" gives major 1, minor hex "A", padded "0A", and returns "1.0A".
            Dim s() As String = Split(_receiver.FirmwareVersion, ".")
            Dim minorHex As String = Hex(CInt(s(1)))
            Return CStr(CDbl(s(0)) - 1) & "." & IIf(minorHex.Length = 1, "0", "") & minorHex
        End Get
    End Property
    Public ReadOnly Property SupportsSelfPaced As Boolean
        Get
            Dim s() As String = Split(_receiver.FirmwareVersion, ".")
            ' Self-paced mode needs a major version above 1, or major 1 with a minor above 52.
            ' "1.53" is true, while "1.52" and a bare "1" are false.
            Return CInt(s(0)) > 1 OrElse (CInt(s(0)) = 1 AndAlso s.Length > 1 AndAlso CInt(s(1)) > 52)
        End Get
    End Property
    Property JoinCode As Integer
        Get
            Return _receiver.JoinCode
        End Get
        Set(value As Integer)
            _receiver.JoinCode = value
        End Set
    End Property
    Public Property ReceiveMode As Integer
        Get
            Return iReceiveMode
        End Get
        Set(value As Integer)
            iReceiveMode = value
        End Set
    End Property
    Public Property AdvancedReceiveMode As RIDevices.AdvancedReceiverModes
        Get
            ' The enum value is held in an Integer field and converted implicitly in both
            ' directions.
            Return iAdvancedReceiveMode
        End Get
        Set(value As RIDevices.AdvancedReceiverModes)
            iAdvancedReceiveMode = value
        End Set
    End Property
    Public Property ZeroBased As Boolean
        Get
            Return bZeroBased
        End Get
        Set(value As Boolean)
            bZeroBased = value
        End Set
    End Property

    Public Property AllowDuplicates As Boolean
        Get
            Return bAllowDuplicates
        End Get
        Set(value As Boolean)
            bAllowDuplicates = value
        End Set
    End Property
    ''' <summary>
    ''' isTesting decides which branch Receiver_Response takes, and testDef supplies the
    ''' per-question modes used to decode self-paced answers.
    ''' </summary>
    Dim isTesting As Boolean = False
    Dim testDef As TestDefinition
    Public Property AllowedAttempts() As Integer
        Get
            Return _AllowedAttempts
        End Get
        Set(value As Integer)
            _AllowedAttempts = value
        End Set
    End Property
    Private _AllowedAttempts As Integer = 0
    Public ReadOnly Property SerialNumber As String
        Get
            Return _receiver.SerialNumber
        End Get
    End Property
    ''' <summary>
    ''' A Nothing answer string starts no polling. Any call clears isTesting, so later responses are
    ''' handled as live poll answers.
    ''' </summary>
    Public Sub StartCorrectPolling(sValid As String)
        isTesting = False
        If sValid IsNot Nothing Then
            ' CorrectHost_ReceiverPoll stays the mode when AdvancedReceiveMode matches none of the
            ' cases below. Essay shares the spaced alpha mode with Alpha.
            Dim pollMode As New PollMode(Receiver.PollingModes.CorrectHost_ReceiverPoll)

            Select Case AdvancedReceiveMode
                Case RIDevices.AdvancedReceiverModes.SingleAlpha
                    pollMode.Mode = Receiver.PollingModes.Multi_Digit_Alpha
                Case RIDevices.AdvancedReceiverModes.SingleNumeric
                    pollMode.Mode = Receiver.PollingModes.Multi_Digit_Numeric
                Case RIDevices.AdvancedReceiverModes.Alpha
                    pollMode.Mode = Receiver.PollingModes.MultiChoice_Spaced_Alpha
                Case RIDevices.AdvancedReceiverModes.Numeric
                    pollMode.Mode = Receiver.PollingModes.MultiChoice_Spaced_Numeric
                Case RIDevices.AdvancedReceiverModes.Essay
                    pollMode.Mode = Receiver.PollingModes.MultiChoice_Spaced_Alpha
                Case RIDevices.AdvancedReceiverModes.MultRespAlpha
                    pollMode.Mode = Receiver.PollingModes.Multi_MultiRespCorrect_Alpha
                Case RIDevices.AdvancedReceiverModes.MultRespNumeric
                    pollMode.Mode = Receiver.PollingModes.Multi_MultiRespCorrect_Numeric
            End Select


            ' The answer key is sent as ASCII bytes, one byte per character.
            pollMode.Answers = System.Text.ASCIIEncoding.ASCII.GetBytes(sValid)
            pollMode.AllowedAttempts = AllowedAttempts
            pollMode.AllowDuplicates = AllowDuplicates
            _receiver.StartPolling(pollMode)
        End If
    End Sub
    Public Sub StartSelfPacedPolling(test As TestDefinition)
        ' The testing state is set before StartTest so responses to the test are routed to
        ' TestResponse.
        isTesting = True
        testDef = test
        _receiver.StartTest(test)
    End Sub
    Public Sub EndPolling()
        isTesting = False
        _receiver.EndPolling()
    End Sub
    Private Sub Receiver_Feedback(e As FeedbackEventArgs) Handles _receiver.Feedback
        RaiseEvent Feedback(_receiver.SerialNumber, e.DeviceId, e.Feedback)
    End Sub

    Private Sub Receiver_Removed() Handles _receiver.Removed
        ' The underlying receiver is closed before listeners hear of the removal.
        _receiver.Close()
        RaiseEvent Removed(Me)
    End Sub

    Private Sub Receiver_Response(e As ResponseEventArgs) Handles _receiver.Response
        If isTesting Then
            ' Question numbers are one-based and index testDef.questions at Question - 1. Only
            ' these four modes get the character conversion.
            If testDef.questions(e.Question - 1).Mode = Receiver.PollingModes.Multi_Digit_Alpha _
            OrElse testDef.questions(e.Question - 1).Mode = Receiver.PollingModes.Multi_MultiRespCorrect_Alpha _
            OrElse testDef.questions(e.Question - 1).Mode = Receiver.PollingModes.Multi_MultiResp_Alpha _
            OrElse testDef.questions(e.Question - 1).Mode = Receiver.PollingModes.CorrectHost_ReceiverPoll Then
                Dim response As String = ""
                ' Each character is shifted down 16 code points, so "AB" (65, 66) becomes "12"
                ' (49, 50). "J" is mapped directly to "0", because shifting it would give ":".
                For Each c As Char In e.Response.ToCharArray
                    If c = "J" Then
                        response &= "0"
                    Else
                        response &= ChrW(Asc(c) - 16)
                    End If
                Next
                e.Response = response
            End If
            RaiseEvent TestResponse(_receiver.SerialNumber, e.DeviceId, e.Question, e.Response)
        Else
            ' Outside a test, the same conversion applies only to the SingleAlpha and
            ' MultRespAlpha modes.
            If AdvancedReceiveMode = RIDevices.AdvancedReceiverModes.SingleAlpha OrElse AdvancedReceiveMode = RIDevices.AdvancedReceiverModes.MultRespAlpha Then
                Dim response As String = ""
                For Each c As Char In e.Response.ToCharArray
                    If c = "J" Then
                        response &= "0"
                    Else
                        response &= ChrW(Asc(c) - 16)
                    End If
                Next
                e.Response = response
            End If

            ' The event args' IsMultiResponse flag, not the configured mode, picks which event is
            ' raised.
            If e.IsMultiResponse Then
                RaiseEvent MultiDigitResponse(_receiver.SerialNumber, e.DeviceId, e.Response)
            Else
                RaiseEvent Response(_receiver.SerialNumber, e.DeviceId, e.Response)

            End If
        End If
    End Sub
    Private Sub Receiver_UserInformation(e As UserInformationEventArgs) Handles _receiver.UserInformation
        ' First and last names are passed as empty strings, and the device's UserId fills the
        ' UserInfo argument.
        RaiseEvent UserData(_receiver.SerialNumber, e.DeviceId, "", "", e.UserId)
    End Sub
End Class

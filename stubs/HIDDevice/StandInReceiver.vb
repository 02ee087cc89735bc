' Stand-in for a USB HID receiver: a test or a run plugs one in here and sends keypad data through it to the driver object it is connected to.
Public Enum HIDData
    Response
    AlphaData
    MultiDigitData
    QuestionData
    IDData
    UserData
    PresentationData
    SingleDigitTestData
    NXTTestBlock
    NXTTestMessage
    NXTTestResponse
    NXTTestSend
End Enum

Public Class StandInReceiver
    Private Shared ReadOnly oPlugged As New List(Of StandInReceiver)

    Public SerialNumber As String
    Public Type As String
    Public Version As String
    Public Channel As String
    Public UserArea As String = ""
    Public LicenseData() As Byte
    ''' <summary>False for a receiver the driver does not recognise (reported as unknown).</summary>
    Public Known As Boolean = True

    Public Owner As HIDDevice
    Public Polling As Boolean
    Public ValidKeys As String
    Public ReceiveMode As Integer
    Public AdvReceiveMode As Integer
    Public ZeroBased As Boolean
    Public AllowDuplicates As Boolean
    Public ReadOnly PollingModes As New Dictionary(Of Integer, Boolean)
    Public ReadOnly SentFrames As New List(Of Byte())

    Public Shared Function Plug(ByVal serial As String, Optional ByVal type As String = "RF", Optional ByVal version As String = "5.0", Optional ByVal channel As String = "41") As StandInReceiver
        Dim r As New StandInReceiver With {.SerialNumber = serial, .Type = type, .Version = version, .Channel = channel}
        SyncLock oPlugged
            oPlugged.Add(r)
        End SyncLock
        Return r
    End Function

    Public Sub Unplug()
        SyncLock oPlugged
            oPlugged.Remove(Me)
        End SyncLock
        Owner = Nothing
        Polling = False
    End Sub

    Public Shared Function Plugged() As List(Of StandInReceiver)
        SyncLock oPlugged
            Return New List(Of StandInReceiver)(oPlugged)
        End SyncLock
    End Function

    Public Shared Function Find(ByVal serial As String) As StandInReceiver
        Return Plugged.Find(Function(r) r.SerialNumber = serial)
    End Function

    ''' <summary>Keypad data as the receiver passes it up; dropped unless a driver object holds the receiver and it is polling.</summary>
    Public Function Send(ByVal kind As HIDData, ByVal deviceId As String, ByVal response As String, Optional ByVal controlNumber As String = "", Optional ByVal status As Integer = 0) As Boolean
        Dim o = Owner
        If o Is Nothing OrElse Not Polling Then Return False
        o.Deliver(kind, New HIDResponseEventArgs(SerialNumber, deviceId, response, controlNumber, status))
        Return True
    End Function

    ''' <summary>A self-paced test frame from a keypad (kind NXTTestBlock, NXTTestMessage, NXTTestResponse or NXTTestSend).</summary>
    Public Function SendTest(ByVal kind As HIDData, ByVal deviceId As String, ByVal data() As Byte, ByVal subCommand As Byte, Optional ByVal status As Integer = 0) As Boolean
        Dim o = Owner
        If o Is Nothing OrElse Not Polling Then Return False
        o.Deliver(kind, New NXTTestResponseEventArgs(SerialNumber, deviceId, data, subCommand, status))
        Return True
    End Function
End Class

Public Class HIDResponseEventArgs
    Inherits EventArgs
    Public ReadOnly SerialNumber As String
    Public ReadOnly DeviceId As String
    Public ReadOnly Response As String
    Public ReadOnly ControlNumber As String
    Public ReadOnly Status As Integer

    Public Sub New(ByVal serialNumber As String, ByVal deviceId As String, ByVal response As String, Optional ByVal controlNumber As String = "", Optional ByVal status As Integer = 0)
        Me.SerialNumber = serialNumber
        Me.DeviceId = deviceId
        Me.Response = response
        Me.ControlNumber = controlNumber
        Me.Status = status
    End Sub
End Class

Public Class NXTTestResponseEventArgs
    Inherits EventArgs
    Public ReadOnly SerialNumber As String
    Public ReadOnly DeviceId As String
    Public ReadOnly Data() As Byte
    Public ReadOnly SubCommand As Byte
    ''' <summary>A count, index or question number, by sub-command.</summary>
    Public ReadOnly Status As Integer

    Public Sub New(ByVal serialNumber As String, ByVal deviceId As String, ByVal data() As Byte, ByVal subCommand As Byte, Optional ByVal status As Integer = 0)
        Me.SerialNumber = serialNumber
        Me.DeviceId = deviceId
        Me.Data = data
        Me.SubCommand = subCommand
        Me.Status = status
    End Sub
End Class

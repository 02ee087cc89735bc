' Manages a set of HID receivers for a response source. Initialize creates one shared
' LorvoniaHID.HIDDevice, enumerates the attached devices, and builds an HIDReceiver for each
' device that connects, keeping only IR receivers if asked. The receiver list is guarded by a
' one-slot semaphore, which is held while Initialize and the broadcast methods walk the list.
' Events from the device object are raised again as this class's own events, some of them reshaped
' on the way. Raw bytes in both directions are passed to the owning response source.
Imports LorvoniaHID
'This class is called as a response source.  It can handle initializing and configuring HID receivers.
Friend Class HIDDevices


    ''' <summary>
    ''' The owning response source, set in the constructor; the ReceivedData and SentData handlers
    ''' forward raw bytes to it.
    ''' </summary>
    Private oRS As TTResponseSource
    ''' <summary>
    ''' Passed to oHID.Initialize only when Initialize first creates the device object, not on later
    ''' calls.
    ''' </summary>
    Private Const kINITSTRING As String = "85EE46D056C2"

    Public Event Response(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)
    Public Event PresentationData(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)
    Public Event MultiDigitResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String)
    Public Event Feedback(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Feedback As String)
    Public Event UserData(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String)
    Public Event TestData(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Control As String, ByVal Data As String())
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whatever instance is assigned;
    ''' setting it to Nothing detaches them.
    ''' </summary>
    Friend WithEvents oHID As LorvoniaHID.HIDDevice
    Public Event TestBlock(ByVal e As NXTTestResponseEventArgs)
    Public Event TestMessage(ByVal e As NXTTestResponseEventArgs)
    Public Event TestResponse(ByVal e As NXTTestResponseEventArgs)
    Public Event TestSend(ByVal e As NXTTestResponseEventArgs)


    Private oReceivers As New List(Of HIDReceiver)
    ''' <summary>
    ''' A semaphore with one slot used as a lock. It is not tied to a thread, so a method that holds
    ''' it must not call another method here that waits on it, or it will block itself.
    ''' </summary>
    Private oLock As New System.Threading.Semaphore(1, 1)

    Friend Sub Remove(ByVal oReceiver As HIDReceiver)
        oReceivers.Remove(oReceiver)
    End Sub

    Public ReadOnly Property ReceiverCount As Integer
        Get
            If oReceivers Is Nothing Then
                Return 0
            Else
                Return oReceivers.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Open receivers are closed before they are removed. Afterwards oReceivers is empty, and
    ''' ReceiverCount then returns 0.
    ''' </summary>
    Public Sub Shutdown()
        If oReceivers.Count > 0 Then
            While oReceivers.Count > 0
                If oReceivers.Item(0).IsOpen = True Then
                    oReceivers.Item(0).Close()
                End If
                oReceivers.RemoveAt(0)
            End While
        End If
        oReceivers.Clear()
        If oHID IsNot Nothing Then
            oHID.Clear()
        End If
        oReceivers = New List(Of HIDReceiver)
    End Sub

    Public ReadOnly Property UnknownReceivers As List(Of String)
        Get
            Dim unknown = New List(Of String)
            ' Reads oHID directly, so this throws if Initialize has not yet created the device
            ' object. Each call builds a fresh list.
            For i As Integer = 0 To oHID.UnknownDeviceCount() - 1
                unknown.Add(oHID.UnknownDevice(i))
            Next
            Return unknown
        End Get
    End Property

    Default Public ReadOnly Property Receiver(ByVal Index As Integer) As iReceiver
        Get
            ' Returns Nothing instead of throwing for an index outside 0 to ReceiverCount - 1.
            If (Index < 0) OrElse (Index >= oReceivers.Count) Then Return Nothing
            Return oReceivers.Item(Index)
        End Get
    End Property

    Public Function Initialize(ByVal irOnly As Boolean) As Boolean
        ' The device object is created once and reused on every later call; Shutdown clears it but
        ' keeps it.
        If oHID Is Nothing Then
            oHID = New LorvoniaHID.HIDDevice
            Dim ret As Integer
            ret = oHID.Initialize(kINITSTRING)
            Dim lang As String = m_oSettings.LanguageCode()
            ' The character maps are set before the result of Initialize is checked, so they are
            ' applied even when initialization fails.
            oHID.SetCharacterMaps(DeviceLanguage.GetXRMap(lang), DeviceLanguage.GetNXTMap())
            ' Any result other than 1 counts as failure. oHID is set back to Nothing so the next
            ' call retries creation from scratch, and the method returns False before enumerating.
            If ret <> 1 Then
                oLock.WaitOne()
                oReceivers.Clear()
                oLock.Release()
                oHID = Nothing
                Return False
            End If
        End If

        Try
            ' Receivers from an earlier call are closed and dropped before enumerating again, so
            ' calling Initialize twice does not leave duplicate or stale receivers open.
            oLock.WaitOne()
            While oReceivers.Count > 0
                If oReceivers.Item(0).IsOpen = True Then
                    oReceivers.Item(0).Close()
                End If
                oReceivers.RemoveAt(0)
            End While
        Catch
        Finally
            oLock.Release()
        End Try

        Dim iCount As Integer
        Dim i As Integer
        Dim sID As String
        ' Enumerate returns the number of available devices, which bounds the AvailableDevices
        ' loop below. Unknown devices are reported to the response source but are never given a
        ' receiver.
        iCount = oHID.Enumerate
        If oHID.UnknownDeviceCount() > 0 Then
            For i = 0 To oHID.UnknownDeviceCount() - 1
                m_oResponseSource.HandleUnknownDevice(oHID.UnknownDevice(i))
            Next

        End If
        ' Only an exception sets this to False. A device that fails to connect, or an IR-only
        ' filter that keeps nothing, still leaves the result True.
        Dim bAllConnected As Boolean = True
        Try
            oLock.WaitOne()
            For i = 0 To iCount - 1
                ' The Try around each device means one exception marks the result False but the
                ' loop continues with the next device.
                Try
                    sID = oHID.AvailableDevices(i)
                    ' ConnectToHID relorvonia 0 means connected. Devices that fail to connect are
                    ' skipped without a report.
                    If oHID.ConnectToHID(sID) = 0 Then
                        Dim oReceiver As New HIDReceiver(Me, sID)
                        ' With irOnly False every connected receiver is kept. With irOnly True a
                        ' receiver whose Type is not "IR" is closed at once so its connection is
                        ' not left open.
                        If (Not irOnly) OrElse (oReceiver.Type = "IR") Then
                            oReceivers.Add(oReceiver)
                        Else
                            oReceiver.Close()
                        End If
                    End If
                Catch ex As Exception
                    bAllConnected = False
                End Try
            Next
        Catch ex As Exception
            bAllConnected = False
        Finally
            oLock.Release()
        End Try

        Return bAllConnected
    End Function

    ''' <summary>
    ''' Treated as a set of bit flags; oHID_Response tests the TESTMODE bit in it.
    ''' </summary>
    Private iReceiveMode As Integer = 0

    Public Property ReceiveMode As Integer
        Get
            Return iReceiveMode
        End Get
        Set(ByVal value As Integer)
            iReceiveMode = value
        End Set
    End Property

    Private iAdvancedReceiveMode As Integer = 0
    ''' <summary>
    ''' Stored as an Integer and cast back to the enum on read.
    ''' </summary>
    Public Property AdvancedReceiveMode As RIDevices.AdvancedReceiverModes
        Get
            Return CType(iAdvancedReceiveMode, RIDevices.AdvancedReceiverModes)
        End Get
        Set(ByVal value As RIDevices.AdvancedReceiverModes)
            iAdvancedReceiveMode = value
        End Set
    End Property

    Private bZeroBased As Boolean
    Public Property ZeroBased As Boolean
        Get
            Return bZeroBased
        End Get
        Set(ByVal value As Boolean)
            bZeroBased = value
        End Set
    End Property

    Private bAllowDuplicates As Boolean
    Public Property AllowDuplicates As Boolean
        Get
            Return bAllowDuplicates
        End Get
        Set(ByVal value As Boolean)
            bAllowDuplicates = value
        End Set
    End Property

    Public Sub StartCorrectPolling(ByVal sValid As String)
        Try
            oLock.WaitOne()
            For Each oReceiver As HIDReceiver In oReceivers
                ' Each receiver has its own Try, so a failure is logged with its serial number and
                ' the remaining receivers still start. StartPolling and EndPolling follow the same
                ' pattern.
                Try
                    oReceiver.StartCorrectPolling(sValid)
                Catch ex As Exception
                    Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, "Receiver " & oReceiver.SerialNumber & " failed to start polling", ex)
                End Try
            Next
        Catch ex As Exception
        Finally
            oLock.Release()
        End Try
    End Sub

    Public Sub StartPolling()
        Try
            oLock.WaitOne()
            For Each oReceiver As HIDReceiver In oReceivers
                Try
                    oReceiver.StartPolling()
                Catch ex As Exception
                    Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, "Receiver " & oReceiver.SerialNumber & " failed to start polling", ex)
                End Try
            Next
        Catch ex As Exception
        Finally
            oLock.Release()
        End Try
    End Sub

    Public Sub ToggleTestStart(ByVal enabled As Boolean)
        Try
            oLock.WaitOne()
            ' There is no Try for each receiver here. If one receiver throws, the outer Catch
            ' swallows it, and the receivers after it in the list are not toggled.
            For Each oReceiver As HIDReceiver In oReceivers
                oReceiver.ToggleTestStart(enabled)
            Next
        Catch ex As Exception

        Finally
            oLock.Release()
        End Try
    End Sub

    Public Sub EndPolling()
        Try
            oLock.WaitOne()
            For Each oReceiver As HIDReceiver In oReceivers
                Try
                    oReceiver.EndPolling()
                Catch ex As Exception
                    Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, "Receiver " & oReceiver.SerialNumber & " failed to end polling", ex)
                End Try
            Next
        Catch ex As Exception
        Finally
            oLock.Release()
        End Try
    End Sub

    Public Sub New(ByVal oResponseSource As TTResponseSource)
        oRS = oResponseSource
    End Sub

    ''' <summary>
    ''' Alpha data is raised through the same Response event as ordinary responses, so listeners
    ''' cannot tell the two apart.
    ''' </summary>
    Private Sub oHID_AlphaData(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.AlphaData
        RaiseEvent Response(e.SerialNumber, e.DeviceId, e.Response)
    End Sub

    Private Sub oHID_HeartBeat(ByVal ErrorCode As String, ByVal SerialNumber As String) Handles oHID.HeartBeat

    End Sub

    Private Sub oHID_MultiDigitData(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.MultiDigitData
        RaiseEvent MultiDigitResponse(e.SerialNumber, e.DeviceId, e.Response)
    End Sub

    Private Sub oHID_NXTTestBlock(ByVal sender As Object, ByVal e As LorvoniaHID.NXTTestResponseEventArgs) Handles oHID.NXTTestBlock
        RaiseEvent TestBlock(e)
    End Sub

    Private Sub oHID_NXTTestMessage(ByVal sender As Object, ByVal e As LorvoniaHID.NXTTestResponseEventArgs) Handles oHID.NXTTestMessage
        RaiseEvent TestMessage(e)
    End Sub

    Private Sub oHID_NXTTestResponse(ByVal sender As Object, ByVal e As LorvoniaHID.NXTTestResponseEventArgs) Handles oHID.NXTTestResponse
        RaiseEvent TestResponse(e)
    End Sub

    Private Sub oHID_NXTTestSend(ByVal sender As Object, ByVal e As LorvoniaHID.NXTTestResponseEventArgs) Handles oHID.NXTTestSend
        RaiseEvent TestSend(e)
    End Sub

    Private Sub oHID_QuestionData(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.QuestionData
        ' Question data is raised as the Feedback event.
        RaiseEvent Feedback(e.SerialNumber, e.DeviceId, e.Response)
    End Sub

    Private Sub oHID_Response(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.Response
        ' A response with Status 1 is passed on only when the TESTMODE bit is set in ReceiveMode;
        ' a response with any other status is always passed on. For example, with ReceiveMode 0 a
        ' Status 1 response is dropped.
        If (e.Status = 1) Then
            If (Me.ReceiveMode And ReceiveModes.TESTMODE) = ReceiveModes.TESTMODE Then
                RaiseEvent Response(e.SerialNumber, e.DeviceId, e.Response)
            End If
        Else
            RaiseEvent Response(e.SerialNumber, e.DeviceId, e.Response)

        End If
    End Sub

    Private Sub oHID_IDData(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.IDData
        ' ID data carries no name, so it is raised as UserData with empty first and last names and
        ' the whole response as UserInfo.
        RaiseEvent UserData(e.SerialNumber, e.DeviceId, "", "", e.Response)
    End Sub

    Private Sub oHID_UserData(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.UserData
        Dim s() As String
        ' The response is split on tabs into first name, last name and user info. For example, "A"
        ' & vbTab & "B" & vbTab & "C" gives FName "A", LName "B" and UserInfo "C".
        s = Split(e.Response, vbTab)
        RaiseEvent UserData(e.SerialNumber, e.DeviceId, s(0), s(1), s(2))
    End Sub

    Private Sub oHID_PresentationData(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.PresentationData
        RaiseEvent PresentationData(e.SerialNumber, e.DeviceId, e.Response)
    End Sub

    Private Sub oHID_SingleDigitTestData(ByVal sender As Object, ByVal e As LorvoniaHID.HIDResponseEventArgs) Handles oHID.SingleDigitTestData
        ' The tab-separated response is passed as an array, along with the control number.
        RaiseEvent TestData(e.SerialNumber, e.DeviceId, e.ControlNumber, Split(e.Response, vbTab))
    End Sub

    Private Sub oHID_ReceivedData(ByVal sender As Object, ByVal Data() As Byte) Handles oHID.ReceivedData
        ' Raw incoming bytes go to the response source unchanged; SentData below does the same for
        ' outgoing bytes.
        Me.oRS.RaiseIncoming(Data)
    End Sub

    Private Sub oHID_SentData(ByVal sender As Object, ByVal Data() As Byte) Handles oHID.SentData
        Me.oRS.RaiseOutgoing(Data)
    End Sub
End Class

Imports Lorvonia.MelveRen
Imports Lorvonia.TTSessionLibrary.TTEvents
Imports System.Drawing
Imports System.Text
Imports System.ComponentModel
Imports System.Threading
Imports System.IO


Imports System.Windows.Forms
Imports LorvoniaHID
Imports Lorvonia.TTSessionLibrary
Imports SelreTec
Imports EvdeVio
Imports VelviTra
Imports System.Linq

Partial Public Class TTResponseSource

    Private MaxNXTVersion As New Version(1, 2, 0)

#Region "  Source Classes  "
	''' <summary>
	''' Lets code outside this class raise Incoming with a raw byte buffer; the event fires on the
	''' caller's thread, with no marshalling to oSyncObject.
	''' </summary>
	Friend Sub RaiseIncoming(ByVal Data() As Byte)
		RaiseEvent Incoming(Data)
	End Sub
	Public Event Incoming(ByVal Data() As Byte)
	Private Property Valid As Object
	''' <summary>
	''' Outgoing counterpart of RaiseIncoming, also raised on the caller's thread.
	''' </summary>
	Friend Sub RaiseOutgoing(ByVal Data() As Byte)
		RaiseEvent Outgoing(Data)
	End Sub
	Public Event Outgoing(ByVal Data() As Byte)
	''' <summary>
	''' When set, this object takes over delivery: RaiseNewResponse, RaiseNewFeedback and
	''' RaiseNewChat pass their data to its Response method instead of raising their events, and
	''' RaiseNewPointResponse drops point responses. Through WithEvents, its StartPolling and
	''' EndPolling events also drive this class.
	''' </summary>
	Friend WithEvents oPollingObject As iTTPollingObject = Nothing

#Region "Unknown Devices"
	''' <summary>
	''' Key and value are the same device string; the list only records which unknown devices have
	''' already been reported.
	''' </summary>
	Private UnknownDevices As New SortedList(Of String, String)
	''' <summary>
	''' Reports each unknown device once. The first call for a device string raises UnknownDevice
	''' through RaiseErrorMessage, which reaches its Case Else and raises ErrorMessage directly on
	''' the caller's thread. Later calls for the same string do nothing.
	''' </summary>
	Friend Sub HandleUnknownDevice(ByVal device As String)
		If (Not UnknownDevices.ContainsKey(device)) Then
			UnknownDevices.Add(device, device)
			RaiseErrorMessage(TTResponseSourceCodes.UnknownDevice)
		End If
	End Sub
#End Region

#End Region

    ''' <summary>
    ''' Factory and only way to build an instance, since the constructor is private. It stores the
    ''' language table and settings in the shared fields and gives the settings to
    ''' ResponseWareServer before checking them. A Nothing Settings therefore still reaches
    ''' ResponseWareServer.Settings, while Create returns Nothing without building anything. On
    ''' success the new instance becomes m_oResponseSource and subscribes to the remote poll
    ''' server's ClientsChanged and ResponseReceived events.
    ''' </summary>
    Public Shared Function Create(ByVal AuthenticationCode As String, ByVal Settings As ITTResponseSourceSettings, ByVal oSyncObject As System.ComponentModel.ISynchronizeInvoke, ByVal oLanguage As SortedList(Of String, String)) As TTResponseSource
            m_oLanguageEntries = oLanguage
            m_oSettings = Settings
            ResponseWareServer.Settings = m_oSettings

            If m_oSettings Is Nothing Then Return Nothing

            ' Reads the timeout modifier from the settings object, which is why the Nothing check
            ' must come first.
            ResponseWareServer.ModifyResponseWareTimeout(m_oSettings.ResponseWareTimeoutModifier)

            ' The constructor starts the update timer, may start the remote poll server and
            ' creates the receiver objects, so all of that happens inside Create.
            m_oResponseSource = New TTResponseSource(oSyncObject)

            AddHandler ValreNia.RemotePollServer.ClientsChanged, AddressOf m_oResponseSource.RemotePollServer_ClientsChanged
            AddHandler ValreNia.RemotePollServer.ResponseReceived, AddressOf m_oResponseSource.RemotePollServer_ResponseReceived

            Return m_oResponseSource
    End Function

    ''' <summary>
    ''' Replaces the target that every Call method posts to, so later events run on the new object's
    ''' thread. The update timer keeps the SynchronizingObject it was given in the constructor.
    ''' </summary>
    Public Sub ChangeSyncSource(ByVal oSyncObject As System.ComponentModel.ISynchronizeInvoke)
        Me.oSyncObject = oSyncObject
    End Sub

    ''' <summary>
    ''' Shared entry for responses that arrive without a receiver object. It is ignored when no
    ''' instance exists, when no poll is open or when response is Nothing. Otherwise the trimmed
    ''' text is posted as a NewResponse with the fixed source id "00000001".
    ''' </summary>
    Public Shared Sub AddResponse(ByVal deviceId As String, ByVal response As String)
        If (Not m_oResponseSource Is Nothing) AndAlso (m_oResponseSource.iPollingMode <> TPPollingMode.Closed) Then
            If response IsNot Nothing Then
                m_oResponseSource.CallNewResponse("00000001", deviceId, response.Trim)
            End If
        End If
    End Sub

#Region "  Response Events  "

    Private Shared sKey As String


    ''' <summary>
    ''' Lazily creates one key per process: the text of a new GUID with its dashes removed, which is
    ''' 32 hexadecimal digits. Because sKey is shared, every later read returns the same value.
    ''' </summary>
    Public Shared ReadOnly Property ObtainKey() As String
        Get
            If sKey Is Nothing Then
                Dim oGuid As Guid = Guid.NewGuid()

                sKey = oGuid.ToString.Replace("-", "")
            End If
            Return sKey
        End Get
    End Property

#Region "  ITTWorkSource  "

    ''' <summary>
    ''' Shares bNeedsUpdated with WorkerNeedsUpdated. Setting it True makes UpdateWorker rescan
    ''' devices on its next 100 ms check, after its one-second settle delay.
    ''' </summary>
    Public Property WorkNeedsUpdated() As Boolean
        Get
            Return bNeedsUpdated
        End Get
        Set(ByVal value As Boolean)
            bNeedsUpdated = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The arguments are ByRef, but RaiseNewResponse passes its own ByVal parameters, so a
    ''' handler's changes to them go no further than that method.
    ''' </summary>
    Public Event NewResponse(ByRef Source As String, ByRef DeviceID As String, ByRef Response As String)
    ''' <summary>
    ''' Runs on oSyncObject's thread, queued by CallNewResponse. A registered polling object gets
    ''' the response instead of NewResponse subscribers; the two paths never both run.
    ''' </summary>
    Private Sub RaiseNewResponse(ByVal Source As String, ByVal DeviceID As String, ByVal Response As String)
        If Not oPollingObject Is Nothing Then
            oPollingObject.Response(Source, DeviceID, Response)
        Else
            RaiseEvent NewResponse(Source, DeviceID, Response)
        End If
    End Sub

    ''' <summary>
    ''' Each delegate is created once per instance and reused for every BeginInvoke, so a Call
    ''' method only has to build its argument array.
    ''' </summary>
    Private oRaiseNewResponse As New RaiseNewResponseDelegate(AddressOf RaiseNewResponse)

    Private Delegate Sub RaiseNewResponseDelegate(ByVal Source As String, ByVal DeviceID As String, ByVal Response As String)

    ''' <summary>
    ''' Every text response ends here. The text is trimmed with the Visual Basic Trim function and
    ''' RaiseNewResponse is queued with BeginInvoke, so the caller (often a device or network
    ''' handler) returns before listeners run. oSyncObject must be set before any response arrives.
    ''' </summary>
    Private Sub CallNewResponse(ByRef Source As String, ByRef DeviceID As String, ByRef Response As String)
        Dim args() As Object = {Source, DeviceID, Trim(Response)}

        oSyncObject.BeginInvoke(oRaiseNewResponse, args)
    End Sub

    Public Event NewPointResponse(ByRef Source As String, ByRef DeviceID As String, ByRef Response As PointF)

    ''' <summary>
    ''' Point responses are raised only when no polling object is attached; with one attached they
    ''' are dropped.
    ''' </summary>
    Private Sub RaiseNewPointResponse(ByVal Source As String, ByVal DeviceID As String, ByVal Response As PointF)
        If oPollingObject Is Nothing Then

            RaiseEvent NewPointResponse(Source, DeviceID, Response)
        End If
    End Sub

    Private oRaiseNewPointResponse As New RaiseNewPointResponseDelegate(AddressOf RaiseNewPointResponse)

    Private Delegate Sub RaiseNewPointResponseDelegate(ByVal Source As String, ByVal DeviceID As String, ByVal Response As PointF)

    ''' <summary>
    ''' Same marshalling as CallNewResponse, but the PointF is passed unchanged, with no trimming.
    ''' </summary>
    Private Sub CallNewPointResponse(ByRef Source As String, ByRef DeviceID As String, ByRef Response As PointF)
        Dim args() As Object = {Source, DeviceID, Response}

        oSyncObject.BeginInvoke(oRaiseNewPointResponse, args)
    End Sub

    Public Event NewPresentationData(ByRef Source As String, ByRef DeviceID As String, ByRef PresentationData As String)

    ''' <summary>
    ''' Presentation data bypasses the polling object and always reaches NewPresentationData
    ''' subscribers.
    ''' </summary>
    Private Sub RaiseNewPresentationData(ByVal Source As String, ByVal DeviceID As String, ByVal PresentationData As String)
        RaiseEvent NewPresentationData(Source, DeviceID, PresentationData)
    End Sub

    Private oRaiseNewPresentationData As New RaiseNewPresentationDataDelegate(AddressOf RaiseNewPresentationData)

    Private Delegate Sub RaiseNewPresentationDataDelegate(ByVal Source As String, ByVal DeviceID As String, ByVal PresentationData As String)

    ''' <summary>
    ''' The command text is trimmed before it is queued.
    ''' </summary>
    Private Sub CallNewPresentationData(ByRef Source As String, ByRef DeviceID As String, ByRef PresentationData As String)
        Dim args() As Object = {Source, DeviceID, Trim(PresentationData)}

        oSyncObject.BeginInvoke(oRaiseNewPresentationData, args)
    End Sub

    Public Event ClearResponse(ByRef DeviceID As String)

    ' CallClearResponse and RaiseClearResponse
    Private Sub RaiseClearResponse(ByVal DeviceID As String)
        ' Raised ahead of a replacement answer so listeners can drop the device's earlier one; the
        ' multi-response and multi-digit paths post it just before their NewResponse.
        RaiseEvent ClearResponse(DeviceID)
    End Sub

    Private oRaiseClearResponse As New RaiseClearResponseDelegate(AddressOf RaiseClearResponse)

    Private Delegate Sub RaiseClearResponseDelegate(ByVal DeviceID As String)

    ''' <summary>
    ''' Queued with BeginInvoke like the responses, so the ClearResponse and the NewResponse that
    ''' follows it for the same device are posted in that order.
    ''' </summary>
    Private Sub CallClearResponse(ByRef DeviceID As String)
        Dim args() As Object = {DeviceID}

        oSyncObject.BeginInvoke(oRaiseClearResponse, args)
    End Sub

    Public Event NewFeedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String, ByVal timeStamp As DateTime)

    ''' <summary>
    ''' Feedback follows the same exclusive routing as responses. A polling object gets it through
    ''' Response, which does not receive the timestamp; otherwise NewFeedback fires with the
    ''' timestamp.
    ''' </summary>
    Private Sub RaiseNewFeedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String, ByVal timeStamp As DateTime)
        If Not (oPollingObject Is Nothing) Then
            oPollingObject.Response(Source, DeviceID, Feedback)
        Else
            RaiseEvent NewFeedback(Source, DeviceID, Feedback, timeStamp)
        End If
    End Sub

    Private oRaiseNewFeedback As New RaiseNewFeedbackDelegate(AddressOf RaiseNewFeedback)

    Private Delegate Sub RaiseNewFeedbackDelegate(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String, ByVal timeStamp As DateTime)

    ''' <summary>
    ''' Takes ByVal parameters, unlike the response Call methods. The feedback text is trimmed, and
    ''' the timestamp the caller supplied (Now at receipt in the device handlers) is kept.
    ''' </summary>
    Private Sub CallNewFeedback(ByVal Source As String, ByVal DeviceID As String, ByVal Feedback As String, ByVal timeStamp As DateTime)
        Dim args() As Object = {Source, DeviceID, Trim(Feedback), timeStamp}

        oSyncObject.BeginInvoke(oRaiseNewFeedback, args)
    End Sub

    Public Event NewChat(ByVal Source As String, ByVal deviceID As String, ByVal message As String, ByVal timeStamp As DateTime)

    ''' <summary>
    ''' ResponseWare public chat is routed to the polling object when one is present, so chat text
    ''' then arrives through the same Response call as answers.
    ''' </summary>
    Private Sub RaiseNewChat(ByVal Source As String, ByVal deviceID As String, ByVal chatText As String, ByVal timeStamp As DateTime)
        If (Not (oPollingObject Is Nothing)) Then
            oPollingObject.Response(Source, deviceID, chatText)
        Else
            RaiseEvent NewChat(Source, deviceID, chatText, timeStamp)
        End If
    End Sub

    Private raiseNewChatDel As New RaiseNewChatDelegate(AddressOf RaiseNewChat)

    Private Delegate Sub RaiseNewChatDelegate(ByVal Source As String, ByVal deviceID As String, ByVal chatText As String, ByVal timeStamp As DateTime)

    Private Sub CallNewChat(ByVal Source As String, ByVal deviceID As String, ByVal chatText As String, timeStamp As DateTime)
        Dim args() As Object = {Source, deviceID, Trim(chatText), timeStamp}

        oSyncObject.BeginInvoke(raiseNewChatDel, args)
    End Sub

    Public Event NewUserData(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, ByVal Email As String)
    ''' <summary>
    ''' User data is never routed to the polling object; it always reaches NewUserData subscribers.
    ''' </summary>
    Private Sub RaiseNewUserData(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, ByVal Email As String)
        RaiseEvent NewUserData(Source, DeviceID, FirstName, LastName, UserInfo, Email)

    End Sub

    Private oRaiseNewUserData As New RaiseNewUserDataDelegate(AddressOf RaiseNewUserData)

    Private Delegate Sub RaiseNewUserDataDelegate(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, ByVal Email As String)

    ''' <summary>
    ''' All four text fields are trimmed before posting. Unlike the other Call methods, this one
    ''' does nothing while oSyncObject is Nothing, so user data arriving then is not delivered.
    ''' </summary>
    Private Sub CallNewUserData(ByVal Source As String, ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserInfo As String, ByVal Email As String)
        Dim args() As Object = {Source, DeviceID, Trim(FirstName), Trim(LastName), Trim(UserInfo), Trim(Email)}
        If Not oSyncObject Is Nothing Then
            oSyncObject.BeginInvoke(oRaiseNewUserData, args)
        End If
    End Sub

#Region "Global Response Events"

    Public Event RWWRemotePollUsed(ByVal Value As Boolean)


    Public Event NewEvent(ByVal newEvent As ITTEvent)

    ''' <summary>
    ''' Refreshes the analytics ResponseWare connection count from RWWTotalConnections before
    ''' raising NewEvent, on oSyncObject's thread.
    ''' </summary>
    Private Sub RaiseNewEvent(ByVal ttEvent As ITTEvent)
        Repository.Analytics.ResponseWareConnections = RWWTotalConnections
        RaiseEvent NewEvent(ttEvent)
    End Sub

    Private oRaiseNewEvent As New RaiseNewEventDelegate(AddressOf RaiseNewEvent)

    Private Delegate Sub RaiseNewEventDelegate(ByVal ttEvent As ITTEvent)

    Private Sub CallNewEvent(ByVal ttEvent As ITTEvent)
        Dim args() As Object = {ttEvent}

        oSyncObject.BeginInvoke(oRaiseNewEvent, args)
    End Sub

#End Region


#End Region
#Region "   Test Events   "
    Public Event NewTestBlock(ByVal e As NXTTestResponseEventArgs)
    ''' <summary>
    ''' Every test event in this region follows the same pattern: the Raise method fires the event,
    ''' a cached delegate points at it, and the Call method posts it to oSyncObject with
    ''' BeginInvoke. The handlers for both HID and RIDevices feed these, and the event-args object
    ''' is passed through unchanged.
    ''' </summary>
    Private Sub RaiseNewTestBlock(ByVal e As NXTTestResponseEventArgs)
        RaiseEvent NewTestBlock(e)
    End Sub

    Private oRaiseNewTestBlock As New RaiseNewTestBlockDelegate(AddressOf RaiseNewTestBlock)

    Private Delegate Sub RaiseNewTestBlockDelegate(ByVal e As NXTTestResponseEventArgs)

    Private Sub CallNewTestBlock(ByVal e As NXTTestResponseEventArgs)
        Dim args() As Object = {e}

        oSyncObject.BeginInvoke(oRaiseNewTestBlock, args)
    End Sub

    Public Event NewTestMessage(ByVal e As NXTTestResponseEventArgs)
    Private Sub RaiseNewTestMessage(ByVal e As NXTTestResponseEventArgs)
        RaiseEvent NewTestMessage(e)
    End Sub

    Private oRaiseNewTestMessage As New RaiseNewTestMessageDelegate(AddressOf RaiseNewTestMessage)

    Private Delegate Sub RaiseNewTestMessageDelegate(ByVal e As NXTTestResponseEventArgs)

    Private Sub CallNewTestMessage(ByVal e As NXTTestResponseEventArgs)
        Dim args() As Object = {e}

        oSyncObject.BeginInvoke(oRaiseNewTestMessage, args)
    End Sub

    Public Event NewTestResponse(ByVal e As NXTTestResponseEventArgs)
    Private Sub RaiseNewTestResponse(ByVal e As NXTTestResponseEventArgs)
        RaiseEvent NewTestResponse(e)
    End Sub

    Private oRaiseNewTestResponse As New RaiseNewTestResponseDelegate(AddressOf RaiseNewTestResponse)

    Private Delegate Sub RaiseNewTestResponseDelegate(ByVal e As NXTTestResponseEventArgs)

    Private Sub CallNewTestResponse(ByVal e As NXTTestResponseEventArgs)
        Dim args() As Object = {e}

        oSyncObject.BeginInvoke(oRaiseNewTestResponse, args)
    End Sub

    Public Event NewTestSend(ByVal e As NXTTestResponseEventArgs)
    Private Sub RaiseNewTestSend(ByVal e As NXTTestResponseEventArgs)
        RaiseEvent NewTestSend(e)
    End Sub

    Private oRaiseNewTestSend As New RaiseNewTestSendDelegate(AddressOf RaiseNewTestSend)

    Private Delegate Sub RaiseNewTestSendDelegate(ByVal e As NXTTestResponseEventArgs)

    Private Sub CallNewTestSend(ByVal e As NXTTestResponseEventArgs)
        Dim args() As Object = {e}

        oSyncObject.BeginInvoke(oRaiseNewTestSend, args)
    End Sub

    Public Event NewTestData(ByVal Source As String, ByVal DeviceID As String, ByVal ControlNumber As String, ByVal Data() As String)
    Private Sub RaiseNewTestData(ByVal Source As String, ByVal DeviceID As String, ByVal ControlNumber As String, ByVal Data() As String)
        RaiseEvent NewTestData(Source, DeviceID, ControlNumber, Data)
    End Sub

    Private oRaiseNewTestData As New RaiseNewTestDataDelegate(AddressOf RaiseNewTestData)

    Private Delegate Sub RaiseNewTestDataDelegate(ByVal Source As String, ByVal DeviceID As String, ByVal ControlNumber As String, ByVal Data() As String)

    ''' <summary>
    ''' The Data array is passed by reference, so handlers on oSyncObject's thread receive the same
    ''' array object the device handler produced.
    ''' </summary>
    Private Sub CallNewTestData(ByVal Source As String, ByVal DeviceID As String, ByVal ControlNumber As String, ByVal Data() As String)
        Dim args() As Object = {Source, DeviceID, ControlNumber, Data}

        oSyncObject.BeginInvoke(oRaiseNewTestData, args)
    End Sub


    Public Event NewTestPulseResponse(ByVal Source As String, ByVal DeviceID As String, ByVal Question As Integer, ByVal Response As String)
    Private Sub RaiseNewTestPulseResponse(ByVal Source As String, ByVal DeviceID As String, ByVal Question As Integer, ByVal Response As String)
        RaiseEvent NewTestPulseResponse(Source, DeviceID, Question, Response)
    End Sub

    Private oRaiseNewTestPulseResponse As New RaiseNewTestPulseResponseDelegate(AddressOf RaiseNewTestPulseResponse)

    Private Delegate Sub RaiseNewTestPulseResponseDelegate(ByVal Source As String, ByVal DeviceID As String, ByVal Question As Integer, ByVal Response As String)

    ''' <summary>
    ''' Fed only by the pulse receiver's TestResponse handler, after CheckPulseUserData has run;
    ''' Question is the number the receiver reported.
    ''' </summary>
    Private Sub CallNewTestPulseResponse(ByVal Source As String, ByVal DeviceID As String, ByVal Question As Integer, ByVal Response As String)
        Dim args() As Object = {Source, DeviceID, Question, Response}

        oSyncObject.BeginInvoke(oRaiseNewTestPulseResponse, args)
    End Sub

#End Region
#Region "  Source Messages "

    Public Event Disconnection(ByVal Source As String, ByVal DeviceID As String)

    ' Added for testing;
    ' Should be removed from the TPeClient library code and responses should
    ' flow thorugh directly.
    Private Class InternalMessage
        ''' <summary>
        ''' IsError chooses the replay path in ListeningToMessages: True for errors built with the
        ''' two-argument constructor, False for warnings built from text alone.
        ''' </summary>
        Public IsError As Boolean = False
        Public ErrorCode As TTResponseSourceCodes
        Public Data As String
        Public Sub New(ByVal newErrorCode As TTResponseSourceCodes, ByVal newData As String)
            IsError = True
            ErrorCode = newErrorCode
            Data = newData
        End Sub

        Public Sub New(ByVal message As String)
            Data = message
        End Sub
    End Class
    ''' <summary>
    ''' Holds warnings and errors raised while nobody listens, in arrival order, until the
    ''' ListeningToMessages setter drains it.
    ''' </summary>
    Private _internalMessageQueue As New Queue(Of InternalMessage)
    Private _listeningToMessages As Boolean = False
    ''' <summary>
    ''' Any assignment, True or False, drains the queue. Replayed messages go straight to the Raise
    ''' methods on the setter's thread, not through oSyncObject. Errors replay without their
    ''' original response argument, so an AttempReconnectPrompt queued this way shows only the
    ''' OK-only disconnect dialog.
    ''' </summary>
    Public Property ListeningToMessages() As Boolean
        Get
            Return _listeningToMessages
        End Get
        Set(ByVal value As Boolean)
            _listeningToMessages = value
            While _internalMessageQueue.Count > 0
                Dim oInternalMessage As InternalMessage = _internalMessageQueue.Dequeue
                If oInternalMessage.IsError Then
                   RaiseErrorMessage(oInternalMessage.ErrorCode, oInternalMessage.Data)
                Else
                    RaiseWarningMessage(oInternalMessage.Data)
                End If
            End While
        End Set
    End Property

    Public Event WarningMessage(ByVal Message As String)

    ''' <summary>
    ''' Friend so other classes can raise a warning directly on their own thread, without the queue
    ''' or oSyncObject.
    ''' </summary>
    Friend Sub RaiseWarningMessage(ByVal warningText As String)
        RaiseEvent WarningMessage(warningText)
    End Sub

    Private oRaiseWarningMessage As New RaiseWarningMessageDelegate(AddressOf RaiseWarningMessage)

    Private Delegate Sub RaiseWarningMessageDelegate(ByVal warningText As String)

    ''' <summary>
    ''' Takes Object to match the way its argument travels in the args array, and converts it with
    ''' CStr when queuing. While nobody listens, the warning is queued for later replay; otherwise
    ''' it is posted asynchronously.
    ''' </summary>
    Private Sub CallWarningMessage(ByVal warningText As Object)
        If Not ListeningToMessages Then
            _internalMessageQueue.Enqueue(New InternalMessage(CStr(warningText)))
            Return
        End If

        Dim args() As Object = {warningText}

        oSyncObject.BeginInvoke(oRaiseWarningMessage, args)
    End Sub


    Public Property SuppressResponseSourceErrors As Boolean = True

    ''' <summary>
    ''' response is ByRef so a handler can pass a reply back through CallErrorMessage to whoever
    ''' reported the error.
    ''' </summary>
    Public Event ErrorMessage(ByVal ErrorCode As TTResponseSourceCodes, ByVal Data As String, ByRef response As String)

    ''' <summary>
    ''' Four codes are handled here with modal dialogs instead of the ErrorMessage event.
    ''' ConnectionTimeout, AttempReconnectPrompt and CommunicationFailure first close the
    ''' ResponseWare login form if it is still open; BadMessage shows the raw data. Every other
    ''' code, UnknownDevice included, raises ErrorMessage.
    ''' </summary>
    Friend Sub RaiseErrorMessage(ByVal ErrorCode As TTResponseSourceCodes, Optional ByVal Data As String = "", Optional ByRef response As String = Nothing)
        Select Case ErrorCode
            Case TTResponseSourceCodes.ConnectionTimeout
                '3007
                If oRWW IsNot Nothing AndAlso oRWW.IsDisposed = False Then oRWW.Close()
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.TimeOutMessage, MsgBoxStyle.OkOnly, "", Nothing, "OK")

            Case TTResponseSourceCodes.AttempReconnectPrompt
                If oRWW IsNot Nothing AndAlso oRWW.IsDisposed = False Then oRWW.Close()
                ' A non-Nothing response means the caller wants an answer: pressing OK on the
                ' Retry dialog sets it to RECONNECT, and Cancel leaves it unchanged. Called with
                ' Nothing, only an informational dialog is shown.
                If response IsNot Nothing Then
                    If CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.RWW_Disconnect, MsgBoxStyle.OkCancel, "", Nothing, My.Resources.Localization.Retry) = System.Windows.Forms.DialogResult.OK Then
                        response = "RECONNECT"
                    End If

                Else
                    CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.RWW_Disconnect, MsgBoxStyle.OkOnly, "", Nothing, "OK")
                End If

            Case TTResponseSourceCodes.CommunicationFailure
                If oRWW IsNot Nothing AndAlso oRWW.IsDisposed = False Then oRWW.Close()
                CYVIRO.TTMsgBox.ShowForm(My.Resources.Localization.RWW_Disconnect, MsgBoxStyle.OkOnly, "", Nothing, "OK")

            Case TTResponseSourceCodes.BadMessage
                ' The raw message text becomes the dialog body, under a fixed English title.
                CYVIRO.TTMsgBox.ShowForm(Data, MsgBoxStyle.OkOnly, "Bad ResponseWare Message", Nothing, "OK")

            Case Else
                RaiseEvent ErrorMessage(ErrorCode, Data, response)

        End Select

    End Sub

    ''' <summary>
    ''' The only Call method that blocks. It uses Invoke rather than BeginInvoke so the dialog's
    ''' answer can return: response travels inside args, Invoke stores the handler's ByRef result
    ''' back into args(2), and that value is copied to the caller. While nobody listens, the error
    ''' is queued and response keeps its incoming value.
    ''' </summary>
    Friend Sub CallErrorMessage(ByVal ErrorCode As TTResponseSourceCodes, ByVal Data As String, ByRef response As String)
        If Not ListeningToMessages Then
            _internalMessageQueue.Enqueue(New InternalMessage(ErrorCode, Data))
            Return
        End If

        Dim args() As Object = {ErrorCode, Data, response}

        oSyncObject.Invoke(oRaiseErrorMessage, args)

        response = CStr(args(2))
    End Sub

    Private oRaiseErrorMessage As New RaiseErrorMessageDelegate(AddressOf RaiseErrorMessage)

    Private Delegate Sub RaiseErrorMessageDelegate(ByVal ErrorCode As TTResponseSourceCodes, ByVal Data As String, ByRef response As String)

    Public Event FailedChatSend(ByVal errorCode As TTResponseSourceCodes, ByVal messageText As String)

    ''' <summary>
    ''' Friend raise for chat sends that ResponseWare reported as failed; messageText is the text
    ''' that was not delivered.
    ''' </summary>
    Friend Sub RaiseFailedChatSend(ByVal errorCode As TTResponseSourceCodes, ByVal messageText As String)
        RaiseEvent FailedChatSend(errorCode, messageText)
    End Sub

    Private raiseFailedChatSendDel As New RaiseFailedChatSendDelegate(AddressOf RaiseFailedChatSend)

    Private Delegate Sub RaiseFailedChatSendDelegate(ByVal errorCode As TTResponseSourceCodes, ByVal messageText As String)

    Private Sub CallFailedChatSendDel(ByVal errorCode As TTResponseSourceCodes, ByVal messageText As String)
        Dim args() As Object = {errorCode, messageText}

        oSyncObject.BeginInvoke(raiseFailedChatSendDel, args)
    End Sub

#End Region

#Region "  Variables  "

    ''' <summary>
    ''' Source of the valid-key strings in sValid. StartPolling slices it: Substring(1, n) for keys
    ''' starting at 1, Substring(0, n) for zero-based keys, and the whole string for free-text
    ''' modes. The string has 11 characters, so Substring(1, n) fits at most 10 keys and
    ''' Substring(0, n) at most 11.
    ''' </summary>
    Private kVALID As String = "01234567890"
    ''' <summary>
    ''' Valid keys for MomentToMoment polls, matching the five answers StartPolling gives them.
    ''' </summary>
    Private kVALID_M2M As String = "12345"
    ''' <summary>
    ''' Closed, the default, is the value every response handler checks in order to discard input
    ''' outside a poll.
    ''' </summary>
    Dim iPollingMode As TPPollingMode = TPPollingMode.Closed
    ''' <summary>
    ''' Closed through FIB take the implicit values 0 to 7; TestData and HotSpot are fixed at 10 and
    ''' 20.
    ''' </summary>
    Public Enum TPPollingMode
        Closed
        SingleResponse
        MultiResponse
        MomentToMoment
        ShortAnswer
        Essay
        Numeric
        FIB
        TestData = 10

        ' 12.4+
        HotSpot = 20
    End Enum
    ''' <summary>
    ''' Only Inactive and Polling are assigned in this class, and IsPolling reads it.
    ''' </summary>
    Dim iMode As TPMode = TPMode.Inactive
    ''' <summary>
    ''' Receiver flag word built by StartPolling and StartTestPolling from RIDevices.ReceiverModes
    ''' values; each receiver family receives it with CheckSumValidation added.
    ''' </summary>
    Private iReceiverMode As Integer
    ''' <summary>
    ''' One RIDevices.AdvancedReceiverModes value chosen per question type; it stays 0 outside
    ''' polling and in HotSpot and MomentToMoment polls.
    ''' </summary>
    Private iAdvancedReceiverMode As Integer
    ''' <summary>
    ''' Reset by every StartPolling and copied from the question; StartRIDevicePolling turns True
    ''' into one allowed attempt on the pulse receiver.
    ''' </summary>
    Private firstResponseOnly As Boolean = False

    ''' <summary>
    ''' DisplayResults is fixed at 100, so ShowText becomes 101.
    ''' </summary>
    Public Enum TPMode
        Inactive
        Polling
        DisplayResults = 100
        ShowText
    End Enum

    ''' <summary>
    ''' Recorded from the flag passed to ShowResponseWareForm.
    ''' </summary>
    Friend IsFIPSCompliant As Boolean = False
#End Region
#Region "  Functions  "

    ''' <summary>
    ''' Title, Answers, BulletStyle and ResponseLength describe the question being polled, and
    ''' StartPolling replaces them together. ResponseLength holds the question's response limit,
    ''' except in single-response polls, where it is forced to 1.
    ''' </summary>
    Public Property Title() As String = ""
    Public Property Message() As String = ""
    Public Answers() As String
    Public Property BulletStyle() As TTBulletStyle = 0
    Public Property ResponseLength() As Integer = 1

#Region "Anonymous mode"
    Private bAnonymous As Boolean = False
#End Region

#Region "Unlimited Polling"
    Friend bUnlimited As Boolean = False
#End Region

#Region "Luidia Enabled"
    Friend bLuidiaEnabled As Boolean = False
#End Region

#Region "Lab enabled"
    Friend bPresenterLicense As Boolean = False
#End Region

    ' information needed for other products
    ' raised for each question
    Private ReadOnly _RWWUserDataList As New SortedList(Of String, RWWUserData)
    ''' <summary>
    ''' Cached ResponseWare participant details. UserID holds the user id the server sent, and it is
    ''' later passed on as the UserInfo field of NewUserData.
    ''' </summary>
    Private Class RWWUserData
        Public DeviceID As String
        Public FirstName As String
        Public LastName As String
        Public UserID As String
        Public Email As String
        Public Sub New(ByVal ID As String, ByVal First As String, ByVal Last As String, ByVal Data As String, ByVal emailAddress As String)
            DeviceID = ID
            FirstName = First
            LastName = Last
            UserID = Data
            Email = emailAddress
        End Sub
    End Class

    ' other stuff...
    Public Property QuestionGUID() As String
    ''' <summary>
    ''' CurrentQuestion and CurrentQuestionHTML stay set for the whole poll, so EndPolling can send
    ''' the correct answer and SessionStarted can resend the question; EndPolling clears both.
    ''' </summary>
    Public Property QuestionType() As TTQuestionType
    Public Property CurrentQuestion() As ITTQuestion
    Private Property CurrentQuestionHTML() As String

    ''' <summary>
    ''' Keys a device may send in the current poll. StartPolling builds it and, outside simulation,
    ''' appends "?"; it is handed to correct-answer polling, the pulse receiver and the simulator.
    ''' </summary>
    Friend sValid As String = ""

    ''' <summary>
    ''' True only for questions with NUMERIC_ZERO bullets and at least one answer; each receiver
    ''' gets it so keys count from 0.
    ''' </summary>
    Private bZeroBased As Boolean

    ''' <summary>
    ''' Copied from multi-choice questions and passed to the pulse, HID and simulator receivers.
    ''' </summary>
    Private bAllowDuplicates As Boolean

#Region "  RIDevices Support  "

    ''' <summary>
    ''' WithEvents fields: assigning Nothing or a new object moves the Handles-clause handlers
    ''' further down with them.
    ''' </summary>
    Friend WithEvents oRIDevice As RIDevices = Nothing
    Friend WithEvents oHIDDevices As HIDDevices
    Friend WithEvents pulseReceiver As TTPulseReceiver = Nothing
    Friend WithEvents oRCAW As RCAW_01.RCAW01 = Nothing

#End Region


#Region " ResponseWare Support "

    ' all syncronization for responseware is managed from this class.  Any events that responseware would 
    ' raise directory should be exposed as part of this public class and the responseware form should call functions from here,
    ' Functions in here only call ResponseWareServer class directly.  However responseware events should be handled in here
    Private WithEvents _responseWareServer As ResponseWareServer = ResponseWareServer.GetInstance

    ''' <summary>
    ''' Given Me so the channel manager can call back into this source.
    ''' </summary>
    Private WithEvents oChannelManager As New TTChannelManager(Me)
    ''' <summary>
    ''' Simulated response generator. Its Response and MultiDigitResponse events share the RIDevices
    ''' handlers, and in the single-digit handler its serial number "Simulated" passes the packet
    ''' check.
    ''' </summary>
    Private WithEvents oSimulated As New TTSimulated
    Private oRandom As New Random()
    Private WithEvents oPresenterWare As New TTPresenterWare

    Public ReadOnly Property ChannelManager() As TTChannelManager
        Get
            Return oChannelManager
        End Get
    End Property


    Public ReadOnly Property PresenterWare() As TTPresenterWare
        Get
            Return oPresenterWare
        End Get
    End Property


    ''' <summary>
    ''' Fires first after three seconds and then every 100 ms; each tick only makes sure the update
    ''' thread has been started.
    ''' </summary>
    Private WithEvents oUpdateTimer As Timers.Timer
    ''' <summary>
    ''' Target of every Call method. As the update timer's SynchronizingObject, it also decides
    ''' which thread runs Elapsed.
    ''' </summary>
    Friend oSyncObject As System.ComponentModel.ISynchronizeInvoke
    ''' <summary>
    ''' When True, single-response polls put RIDevices and HID receivers into correct polling
    ''' against sValid instead of plain polling; simulation forces it off.
    ''' </summary>
    Private bInvalidResponseNotification As Boolean = False
    Public Property InvalidResponseNotification() As Boolean
        Get
            Return bInvalidResponseNotification
        End Get
        Set(ByVal value As Boolean)
            bInvalidResponseNotification = value
        End Set
    End Property
    Private bAcceptUserData As Boolean = False
    Public Property AcceptUserData() As Boolean
        Get
            Return bAcceptUserData
        End Get
        Set(ByVal value As Boolean)
            ' Only a change to True reconfigures devices immediately, through ListenForUserData.
            ' Turning it off takes effect the next time a poll starts or ends.
            If bAcceptUserData <> value Then
                bAcceptUserData = value

                If bAcceptUserData Then
                    ListenForUserData()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Becomes False when RIDevices cannot be constructed in RIDeviceStart or RIDeviceRestart.
    ''' </summary>
    Private bFTDISupport As Boolean = True

    Public ReadOnly Property FTDISupport() As Boolean
        Get
            Return bFTDISupport
        End Get
    End Property

    Private bEnforceList As Boolean = False
    Public Property EnforceParticipantList() As Boolean
        Get
            Return bEnforceList
        End Get
        Set(ByVal value As Boolean)
            bEnforceList = value
        End Set
    End Property

    Private bPollTest As Boolean = False
    Public Property PollTest() As Boolean
        Get
            Return bPollTest
        End Get
        Set(ByVal value As Boolean)
            bPollTest = value
        End Set
    End Property
    ''' <summary>
    ''' Shared by WorkNeedsUpdated and WorkerNeedsUpdated; UpdateWorker polls it and clears it after
    ''' its settle delay.
    ''' </summary>
    Friend bNeedsUpdated As Boolean = False
    Public Property WorkerNeedsUpdated() As Boolean
        Get
            Return bNeedsUpdated
        End Get
        Set(ByVal value As Boolean)
            bNeedsUpdated = value
        End Set
    End Property

    Public ReadOnly Property HasPollingObject() As Boolean
        Get
            If oPollingObject Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Public ReadOnly Property IsPolling() As Boolean
        Get
            Return (iMode = TPMode.Polling)
        End Get
    End Property

    Public ReadOnly Property PollingMode() As TPPollingMode
        Get
            Return iPollingMode
        End Get
    End Property

    Private iSimulateCount As Integer = 0

    Public Property SimulateCount() As Integer
        Get
            Return iSimulateCount
        End Get
        Set(ByVal value As Integer)
            iSimulateCount = value
        End Set
    End Property

    Public ReadOnly Property LabEnabled() As Boolean
        Get
            Return bPresenterLicense
        End Get
    End Property

    Public ReadOnly Property Unlimited() As Boolean
        Get
            Return True
        End Get
    End Property

    Friend iCapacity As Integer = 200000
    Public ReadOnly Property Capacity() As Integer
        Get
            Return iCapacity
        End Get
    End Property

    ''' <summary>
    ''' When True, StartPolling feeds oSimulated instead of ResponseWare and remote poll, and
    ''' EndPolling skips ending the ResponseWare poll.
    ''' </summary>
    Private bSimulated As Boolean = False
    Public Property UseSimulated() As Boolean
        Get
            Return bSimulated
        End Get
        Set(ByVal value As Boolean)
            bSimulated = value
        End Set
    End Property
    ' process the question and start the polling process
    Public Sub StartPolling(ByVal question As ITTQuestion, Optional ByVal overrideHTML As String = Nothing, Optional hsImage As Byte() = Nothing)
        ' Works in three stages: read mode, answers and limits from the question into locals;
        ' commit them to the fields; then build receiver modes and sValid and start every source.
        ' A poll that is already open is ended first with its display cleared. Otherwise RIDevices
        ' and HID polling is stopped, which ends their user-data listening.
        Repository.TTLog.LogTrace(Repository.TTLog.LogEventType.Startup)
        Repository.TTLog.LogTrace(Repository.TTLog.LogEventType.Startup, question.Text)

        Dim newMode As TPPollingMode
        Dim newTitle As String
        Dim newAnswers As String() = Nothing
        Dim newBulletStyle As TTBulletStyle = 0
        Dim newResponseLimit As Integer = 1
        Dim newAllowDuplicates As Boolean = False
        Dim newQuestionGUID As String = String.Empty
        Dim newQuestionType As TTQuestionType
        firstResponseOnly = False

        If Me.iMode = TPMode.Polling Then
            EndPolling(True)
        Else
            If Not Me.oRIDevice Is Nothing Then Me.oRIDevice.EndPolling()
            If Not Me.oHIDDevices Is Nothing Then Me.oHIDDevices.EndPolling()
        End If

        Select Case question.TPQuestionType
            ' Short-answer questions are polled as Essay; only the first-response rule is taken
            ' from them.
            Case TTQuestionType.ShortAnswer ' Short Answer
                newMode = TPPollingMode.Essay
                Dim q As ShortAnswerQuestion = CType(question, ShortAnswerQuestion)
                firstResponseOnly = q.FirstResponseOnly
            Case TTQuestionType.Numeric ' Numeric
                newMode = TPPollingMode.Numeric
                Dim q As NumericResponseQuestion = CType(question, NumericResponseQuestion)
                firstResponseOnly = q.FirstResponseOnly
            Case TTQuestionType.HotSpot
                newMode = TPPollingMode.HotSpot
                Dim q As HotSpotQuestion = CType(question, HotSpotQuestion)
                firstResponseOnly = q.FirstResponseOnly
            ' Answer texts are copied in order into a zero-based array sized from AnswerCount; the
            ' array's length later sets how many keys are valid.
            Case TTQuestionType.SingleResponse ' MC/SR
                newMode = TPPollingMode.SingleResponse
                Dim q As MultiChoiceQuestion = CType(question, MultiChoiceQuestion)
                Dim n As Integer = 0
                ReDim newAnswers(q.AnswerCount - 1)
                For Each answer As TTAnswer In q.Answers
                    newAnswers(n) = answer.Text
                    n += 1
                Next
                newBulletStyle = q.BulletStyle
                newResponseLimit = q.ResponseLimit
                newAllowDuplicates = q.AllowDuplicates
                firstResponseOnly = q.FirstResponseOnly
            ' Ranking questions share the multi-response settings.
            Case TTQuestionType.MultiResponse, TTQuestionType.PriorityRanking ' MC/MR, ranking
                newMode = TPPollingMode.MultiResponse
                Dim q As MultiChoiceQuestion = CType(question, MultiChoiceQuestion)
                Dim n As Integer = 0
                ReDim newAnswers(q.AnswerCount - 1)
                For Each answer As TTAnswer In q.Answers
                    newAnswers(n) = answer.Text
                    n += 1
                Next
                newBulletStyle = q.BulletStyle
                newResponseLimit = q.ResponseLimit
                newAllowDuplicates = q.AllowDuplicates
                firstResponseOnly = q.FirstResponseOnly

            Case TTQuestionType.Essay 'Essay
                Dim q As EssayQuestion = CType(question, EssayQuestion)
                newMode = TPPollingMode.Essay
                firstResponseOnly = q.FirstResponseOnly


            Case TTQuestionType.Matching ' Matching   
                Dim q As MultiChoiceQuestion = CType(question, MultiChoiceQuestion)
                ' Matching follows its response limit: allowing more than one response makes it
                ' a multi-response poll.
                If q.ResponseLimit > 1 Then
                    newMode = TPPollingMode.MultiResponse
                Else
                    newMode = TPPollingMode.SingleResponse
                End If
                Dim n As Integer = 0
                ReDim newAnswers(q.AnswerCount - 1)
                For Each answer As TTAnswer In q.Answers
                    newAnswers(n) = answer.Text
                    n += 1
                Next
                newBulletStyle = q.BulletStyle
                newResponseLimit = q.ResponseLimit
                newAllowDuplicates = q.AllowDuplicates
                firstResponseOnly = q.FirstResponseOnly

            ' Moment-to-moment polls always use the five fixed answers 1 to 5; the ReDim is
            ' immediately replaced by the literal array.
            Case TTQuestionType.M2M ' Moment to moment
                newMode = TPPollingMode.MomentToMoment
                ReDim newAnswers(4)
                newAnswers = {"1", "2", "3", "4", "5"}


        End Select

        newTitle = question.Text
        newQuestionGUID = question.Base.GUID.ToString()
        newQuestionType = question.TPQuestionType

        ' commit changes to global variables
        Me.iMode = TPMode.Polling
        Me.iPollingMode = newMode
        Me.Title = newTitle
        Me.Answers = newAnswers
        Me.BulletStyle = newBulletStyle
        Me.ResponseLength = newResponseLimit
        Me.QuestionGUID = newQuestionGUID
        Me.QuestionType = newQuestionType
        Me.CurrentQuestion = question
        Me.CurrentQuestionHTML = overrideHTML
        ' Reset here, and set again below only for NUMERIC_ZERO bullets.
        Me.bZeroBased = False  ' comes from PC config
        Me.bAllowDuplicates = newAllowDuplicates

        ' Raise initial receive mode to allow all commands since we have not determined what is enabled/disabled
        If Common.m_oSettings.AllowMessaging Then
            ' Receiver modes are rebuilt from scratch for every poll, starting with messaging when
            ' the settings allow it.
            Me.iReceiverMode = RIDevices.ReceiverModes.AllowMessaging
        Else
            Me.iReceiverMode = 0
        End If

        ' Set Top level bit
        Me.iAdvancedReceiverMode = 0

        ' default to allowing user data when in polling mode
        If (Me.bAcceptUserData) Then
            ' response and userdata enbled
            Me.iReceiverMode += RIDevices.ReceiverModes.AllowIDs
        End If

        ' Worked values: no answers gives "1234567890"; four answers with NUMERIC_ZERO bullets
        ' give "0123"; four answers with any other bullet style give "1234".
        If newAnswers Is Nothing OrElse newAnswers.Length = 0 Then
            Me.sValid = kVALID.Substring(1, 10)
        Else
            If Me.BulletStyle = TTBulletStyle.NUMERIC_ZERO Then ' numeric from zero
                Me.bZeroBased = True
                Me.sValid = kVALID.Substring(0, newAnswers.Length)
            Else
                Me.sValid = kVALID.Substring(1, newAnswers.Length)
            End If
        End If

        ' Set Individual Receive Mode 
        Select Case newMode
            Case TPPollingMode.SingleResponse ' Multiple Choice Single Answer
                ' Writes the auto-property's backing field, so a single-response poll always
                ' reports a ResponseLength of 1, whatever the question's limit.
                Me._ResponseLength = 1

                ' Numeric bullet styles pick the NoAlpha advanced modes; every other style, the
                ' default 0 included, picks the Alpha ones.
                Me.iReceiverMode += RIDevices.ReceiverModes.AllowSingleMultiResponse
                Select Case Me.BulletStyle
                    Case TTBulletStyle.NUMERIC, TTBulletStyle.NUMERIC_ZERO
                        iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.SingleResponse_Multi_NoAlpha
                    Case Else
                        iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.SingleResponse_Multi_Alpha
                End Select

            Case TPPollingMode.MultiResponse ' Multiple Choice Multi Answer
                ' Multi-response polls add both the single/multi flag and the multi-response flag.
                Me.iReceiverMode += RIDevices.ReceiverModes.AllowSingleMultiResponse + RIDevices.ReceiverModes.AllowMultiResponse
                Select Case Me.BulletStyle
                    Case TTBulletStyle.NUMERIC, TTBulletStyle.NUMERIC_ZERO
                        iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.MultiResponse_Multi_NoAlpha
                    Case Else
                        iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.MultiResponse_Multi_Alpha
                End Select

            ' The free-text modes accept every key in kVALID, use the essay receiver flag and
            ' differ only in the advanced mode; short-answer questions arrive here as Essay.
            Case TPPollingMode.ShortAnswer, TPPollingMode.Essay
                sValid = kVALID
                Me.iReceiverMode += RIDevices.ReceiverModes.AllowEssay
                iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.Essay

            Case TPPollingMode.FIB
                sValid = kVALID
                Me.iReceiverMode += RIDevices.ReceiverModes.AllowEssay
                iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.FillInBlank

            Case TPPollingMode.Numeric
                sValid = kVALID
                Me.iReceiverMode += RIDevices.ReceiverModes.AllowEssay
                iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.Numeric

            Case TPPollingMode.MomentToMoment
                ' Accepts only the five keys of kVALID_M2M and leaves iAdvancedReceiverMode at 0.
                sValid = kVALID_M2M
                Me.iReceiverMode += RIDevices.ReceiverModes.AllowMomentByMoment

            Case TPPollingMode.TestData
                Me.iReceiverMode += RIDevices.ReceiverModes.AllowTestData

            ' Hot spot polls add no receiver flags and leave the advanced mode at 0.
            Case TPPollingMode.HotSpot


        End Select


        ' In simulation, SimulateData reads the receiver modes before they are zeroed below, so
        ' the simulator sees the real modes while physical receivers start with modes of 0 and
        ' plain polling. ResponseWare and remote poll are not started, and sValid gets no "?".
        If bSimulated Then
            Me.SimulateData(question.TPQuestionType)
            Me.iReceiverMode = 0
            Me.iAdvancedReceiverMode = 0
            bInvalidResponseNotification = False
            Me.StartRIDevicePolling()
            Return
        End If


        ' Adding "?" lets correct-answer polling accept the question-mark key, which the response
        ' handlers turn into feedback rather than an answer.
        sValid &= "?"
        Me.StartRIDevicePolling()


        ' Device receivers are started before ResponseWare and remote poll, so a ResponseWare
        ' failure inside StartRWWPolling does not undo them.
        StartRWWPolling(question, overrideHTML, hsImage)
        ValreNia.RemotePollServer.StartPolling(question)
    End Sub

    ''' <summary>
    ''' Opens a test-data poll with no question. A previous poll is ended as self-paced, which skips
    ''' ending ResponseWare's poll, and messaging is always allowed regardless of settings.
    ''' </summary>
    Public Sub StartTestPolling(ByVal bQuestionEnabled As Boolean)
        Repository.TTLog.LogTrace(Repository.TTLog.LogEventType.Startup)

        If Me.iMode = TPMode.Polling Then
            EndPolling(True, True)
        Else
            If Not Me.oRIDevice Is Nothing Then Me.oRIDevice.EndPolling()
            If Not Me.oHIDDevices Is Nothing Then Me.oHIDDevices.EndPolling()
        End If

        Me.iMode = TPMode.Polling
        ' The Closed value is overwritten a few lines down; only TestData remains once the method
        ' returns.
        Me.iPollingMode = TPPollingMode.Closed

        Me.iReceiverMode = RIDevices.ReceiverModes.AllowMessaging

        If (Me.bAcceptUserData) Then
            Me.iReceiverMode += RIDevices.ReceiverModes.AllowIDs
        End If

        Me.iReceiverMode += RIDevices.ReceiverModes.AllowTestData
        ' The TestData advanced mode also keeps StartRIDevicePolling from starting the pulse
        ' receiver.
        Me.iAdvancedReceiverMode = RIDevices.AdvancedReceiverModes.TestData
        Me.iPollingMode = TPPollingMode.TestData

        ' AllowTestData is already in the word, so the Or changes nothing. The other branch masks
        ' with &HFEFF, which clears bit &H100 and every bit above the low 16.
        If bQuestionEnabled Then
            Me.iReceiverMode = Me.iReceiverMode Or RIDevices.ReceiverModes.AllowTestData
        Else
            Me.iReceiverMode = Me.iReceiverMode And &HFEFF
        End If

        Me.StartRIDevicePolling()

        ' The mode is set again after StartRIDevicePolling, this time without CheckSumValidation,
        ' and the device test clock is toggled to match bQuestionEnabled.
        If Not Me.oRIDevice Is Nothing Then
            Me.oRIDevice.ReceiveMode = Me.iReceiverMode
            Me.oRIDevice.ToggleTestStart(bQuestionEnabled)
        End If

        If Not Me.oHIDDevices Is Nothing Then
            Me.oHIDDevices.ReceiveMode = Me.iReceiverMode
            Me.oHIDDevices.ToggleTestStart(bQuestionEnabled)
        End If
    End Sub


    ''' <summary>
    ''' Flattens every shape of every hot-spot area into one list of corner pairs, with Left/Top as
    ''' the top-left point and Right/Bottom as the bottom-right; the grouping by area is not kept.
    ''' </summary>
    Private Function BuildCorrectAnswerRectangles(ByVal hsQuestion As Lorvonia.TTSessionLibrary.HotSpotQuestion) As List(Of RWCorrectAnswerRectangle)
        Dim correctAnswerRectangles As New List(Of RWCorrectAnswerRectangle)

        For Each area As HotSpotGroup In hsQuestion.Areas
            For Each shape As HotSpotRectangle In area.Shapes
                ' add rect
                Dim rect As New RWCorrectAnswerRectangle()
                rect.topLeft = New RWPoint(shape.rectangle.Left, shape.rectangle.Top)
                rect.bottomRight = New RWPoint(shape.rectangle.Right, shape.rectangle.Bottom)
                correctAnswerRectangles.Add(rect)
            Next
        Next

        Return correctAnswerRectangles
    End Function


    ''' <summary>
    ''' Pushes the current poll settings to every attached receiver. It returns at once while
    ''' UpdateWorker is rescanning; the worker calls it again afterwards, so a poll started during a
    ''' rescan still reaches the receivers.
    ''' </summary>
    Friend Sub StartRIDevicePolling()

        If bUpdating Then Exit Sub


        ' Messaging is re-read from the settings on every call. When it is off, &HFFEF clears bit
        ' &H10 and every bit above the low 16.
        If Common.m_oSettings.AllowMessaging Then
            Me.iReceiverMode = Me.iReceiverMode Or RIDevices.ReceiverModes.AllowMessaging
        Else
            Me.iReceiverMode = Me.iReceiverMode And &HFFEF
        End If

        If (Not oRIDevice Is Nothing) Then
            oRIDevice.ReceiveMode = Me.iReceiverMode Or RIDevices.ReceiverModes.CheckSumValidation
            oRIDevice.AdvReceiveMode = Me.iAdvancedReceiverMode
            oRIDevice.bZeroBased = Me.bZeroBased

            ' Correct polling against sValid is used only for single-response polls with
            ' invalid-response notification on; every other case uses plain polling.
            If Not bInvalidResponseNotification OrElse PollingMode <> TPPollingMode.SingleResponse Then
                oRIDevice.StartPolling()
            Else
                oRIDevice.StartCorrectPolling(sValid)
            End If

        End If

        ' only support these modes, fow now.
        If Not pulseReceiver Is Nothing AndAlso Me.iAdvancedReceiverMode <> RIDevices.AdvancedReceiverModes.TestData Then
            ' The pulse receiver always uses correct polling with sValid; AllowedAttempts is 1
            ' when only the first response counts and 0 otherwise.
            pulseReceiver.ReceiveMode = Me.iReceiverMode Or RIDevices.ReceiverModes.CheckSumValidation
            pulseReceiver.AdvancedReceiveMode = Me.iAdvancedReceiverMode
            pulseReceiver.ZeroBased = Me.bZeroBased
            pulseReceiver.AllowedAttempts = IIf(firstResponseOnly, 1, 0)
            pulseReceiver.AllowDuplicates = bAllowDuplicates
            pulseReceiver.StartCorrectPolling(Me.sValid)
        End If

        If (Not oHIDDevices Is Nothing) Then
            oHIDDevices.ReceiveMode = Me.iReceiverMode Or RIDevices.ReceiverModes.CheckSumValidation
            oHIDDevices.AdvancedReceiveMode = Me.iAdvancedReceiverMode
            oHIDDevices.ZeroBased = Me.bZeroBased
            oHIDDevices.AllowDuplicates = bAllowDuplicates

            If Not bInvalidResponseNotification OrElse PollingMode <> TPPollingMode.SingleResponse Then
                oHIDDevices.StartPolling()

                ' Starts the device test clock only when every bit of recvSingleDigitTestData is
                ' present in the receiver mode word.
                If (Me.iReceiverMode And LorvoniaHID.HIDDevice.recvSingleDigitTestData) = LorvoniaHID.HIDDevice.recvSingleDigitTestData Then
                    ' start test stopwatch on the device
                    oHIDDevices.ToggleTestStart(True)
                End If
            Else
                oHIDDevices.StartCorrectPolling(sValid)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Puts receivers back into idle listening between polls. The mode word is built fresh from
    ''' AcceptUserData, the messaging setting and CheckSumValidation, so any poll flags are dropped.
    ''' RIDevices use user-data polling and HID receivers use plain polling with advanced mode None;
    ''' the pulse receiver is left as it is.
    ''' </summary>
    Friend Sub ListenForUserData()
        Dim iNewMode As Integer = 0
        If bAcceptUserData Then iNewMode = RIDevices.ReceiverModes.AllowIDs
        If Common.m_oSettings.AllowMessaging Then
            iNewMode = iNewMode Or RIDevices.ReceiverModes.AllowMessaging
        End If


        iNewMode = iNewMode Or RIDevices.ReceiverModes.CheckSumValidation

        If (Not oRIDevice Is Nothing) Then
            oRIDevice.ReceiveMode = iNewMode
            oRIDevice.StartUserDataPolling()
        End If

        If (Not oHIDDevices Is Nothing) Then
            oHIDDevices.ReceiveMode = iNewMode
            oHIDDevices.AdvancedReceiveMode = RIDevices.AdvancedReceiverModes.None
            oHIDDevices.StartPolling()
        End If

    End Sub

    ''' <summary>
    ''' Builds one receiver PollMode per question, in list order. Single-response modes carry the
    ''' question's Valid keys as ASCII bytes. Multi-response, ranking and matching modes also carry
    ''' allowed attempts (1 for first-response-only, otherwise 0) and the duplicate rule. Alpha
    ''' bullets and unrecognised styles map to the same Alpha mode.
    ''' </summary>
    Public Shared Function GenerateTestDefinition(ByVal questionList As ITTQuestionList) As TestDefinition

        Dim receiverTestDef As EvdeVio.TestDefinition = New EvdeVio.TestDefinition()
        Dim receiverPollMode As EvdeVio.PollMode = Nothing
        For Each question As ITTQuestion In questionList.Questions
            Select Case question.TPQuestionType
                Case Lorvonia.TTSessionLibrary.TTQuestionType.SingleResponse ' MC/SR
                    Dim q As ITTMultiChoiceQuestion = DirectCast(question, ITTMultiChoiceQuestion)
                    Select Case q.MultichoiceBase.BulletStyle
                        Case TTBulletStyle.NUMERIC, TTBulletStyle.NUMERIC_ZERO
                            receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.SingleResponse_Multi_NoAlpha)

                        Case TTBulletStyle.ALPHA_UPPER, TTBulletStyle.ALPHA_LOWER
                            receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.SingleResponse_Multi_Alpha)

                        Case Else
                            receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.SingleResponse_Multi_Alpha)

                    End Select
                    receiverPollMode.Answers = System.Text.Encoding.ASCII.GetBytes(q.MultichoiceBase.Valid)

                Case Lorvonia.TTSessionLibrary.TTQuestionType.MultiResponse, Lorvonia.TTSessionLibrary.TTQuestionType.PriorityRanking, Lorvonia.TTSessionLibrary.TTQuestionType.Matching ' MC/MR / ranking / matching
                    Dim q As Lorvonia.TTSessionLibrary.ITTMultiChoiceQuestion = DirectCast(question, ITTMultiChoiceQuestion)

                    Select Case q.MultichoiceBase.BulletStyle
                        Case TTBulletStyle.NUMERIC, TTBulletStyle.NUMERIC_ZERO
                            receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.MultiResponse_Multi_NoAlpha)

                        Case TTBulletStyle.ALPHA_UPPER, TTBulletStyle.ALPHA_LOWER
                            receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.MultiResponse_Multi_Alpha)

                        Case Else
                            receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.MultiResponse_Multi_Alpha)

                    End Select
                    receiverPollMode.Answers = System.Text.Encoding.ASCII.GetBytes(q.MultichoiceBase.Valid)
                    receiverPollMode.AllowedAttempts = IIf(q.MultichoiceBase.FirstResponseOnly, 1, 0)
                    receiverPollMode.AllowDuplicates = q.MultichoiceBase.AllowDuplicates
                Case Lorvonia.TTSessionLibrary.TTQuestionType.ShortAnswer, Lorvonia.TTSessionLibrary.TTQuestionType.Essay  ' Short Answer / Essay
                    receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.FillInBlank)

                Case Lorvonia.TTSessionLibrary.TTQuestionType.Numeric    ' Numeric
                    receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.Numeric)
                Case Else ' hot spot, moment to moment: a poll mode of its own keeps the question's place
                    receiverPollMode = New PollMode(EvdeVio.Receiver.PollingModes.CorrectHost_ReceiverPoll)
            End Select
            receiverTestDef.questions.Add(receiverPollMode)
        Next
        Return receiverTestDef
    End Function

    ''' <summary>
    ''' Does nothing unless the pulse receiver reports self-paced support; the whole question list
    ''' becomes a single test definition.
    ''' </summary>
    Public Sub StartPulseSelfPacedPolling(questionList As ITTQuestionList)
        If Me.HasSelfPacedPulseReceiver Then
            pulseReceiver.StartSelfPacedPolling(GenerateTestDefinition(questionList))
        End If
    End Sub

    ''' <summary>
    ''' Acts only while ResponseWare is connected. When GenerateRWQuestion returns Nothing, the
    ''' polling-failed message is shown and ResponseWare gets no question, while the other sources
    ''' keep polling.
    ''' </summary>
    Private Sub StartRWWPolling(ByVal question As ITTQuestion, ByVal overrideHTML As String, Optional hsImage As Byte() = Nothing)
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            ' format of data passed to ResponseWareServer.StartPolling() should be updated to take an ITTQuestion
            ' the individual properties that are used should be made accessible to the implementaiton of ITTQuestion

            Dim rwQuestion As RWBaseQuestion = GenerateRWQuestion(question, overrideHTML, hsImage)
            If rwQuestion IsNot Nothing Then
                _responseWareServer.StartPolling(rwQuestion)
            Else
                Repository.Repository.RaiseDisplayMessage(My.Resources.Localization.ImageUploadFailed, MsgBoxStyle.OkOnly, My.Resources.Localization.PollingFailed)
                Return
            End If
        End If
    End Sub

    ''' <summary>
    ''' clearDisplay chooses between clearing the remote poll display and showing its review. The
    ''' correct answer is sent to ResponseWare only when the display is kept, the poll is not
    ''' simulated, the server is connected, and the question uses the indicator or is a hot spot.
    ''' That step needs CurrentQuestion, which this method clears only at the end.
    ''' </summary>
    Public Sub EndPolling(Optional ByVal clearDisplay As Boolean = False, Optional ByVal isSelfPaced As Boolean = False)
        Repository.TTLog.LogTrace(Repository.TTLog.LogEventType.Startup)


        If clearDisplay Then
            ValreNia.RemotePollServer.EndPolling(My.Resources.Localization.ResponseWare_PollingClosedMessage)
        Else
            ValreNia.RemotePollServer.ShowReview()
        End If

        ' 11.4+
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected AndAlso Not isSelfPaced AndAlso Not Me.bSimulated Then
            ' DoEvents lets pending window messages run before the correct-answer step below.
            Me._responseWareServer.EndPolling(clearDisplay)
            System.Windows.Forms.Application.DoEvents()
        End If

        ' 11.4+
        If Not Me.bSimulated AndAlso Not Me._responseWareServer Is Nothing AndAlso Me._responseWareServer.IsConnected AndAlso Not Me.CurrentQuestion Is Nothing AndAlso Not clearDisplay Then
            If Me.CurrentQuestion.Base.UseCorrectAnswerIndicator OrElse Me.CurrentQuestion.TPQuestionType = TTQuestionType.HotSpot Then
                Me.ShowCorrectAnswer(Me.CurrentQuestion)
            End If
        End If

        ' RIDevices, the pulse receiver and the simulator are stopped here; HID receivers are
        ' switched over by ListenForUserData below instead.
        If Not oRIDevice Is Nothing Then
            oRIDevice.EndPolling()
        End If

        If Not Me.pulseReceiver Is Nothing Then
            Me.pulseReceiver.EndPolling()
        End If

        Me.oSimulated.EndPolling()

        ' Ending polling does not since to occur until host is done with the results.  If there is a need for this, it can be
        ' restored;  as of right now, however, the preferable behaviour is to keep the baton as long as possible.
        ValreNia.RemotePollServer.HaveResponsesCleared(2000)

        ' Closed makes every response handler discard late input from now on. iReceiverMode is not
        ' reset here; the next poll rebuilds it.
        Me.iAdvancedReceiverMode = 0
        Me.iMode = TPMode.Inactive
        Me.iPollingMode = TPPollingMode.Closed

        ListenForUserData()

        Me.CurrentQuestion = Nothing
        Me.CurrentQuestionHTML = Nothing

    End Sub

    ''' <summary>
    ''' Clears the ResponseWare display when connected, and always closes the remote poll display
    ''' with the polling-closed message.
    ''' </summary>
    Public Sub EndReview()
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            Me._responseWareServer.ClearDisplay(My.Resources.Localization.ResponseWare_PollingClosedMessage)
        End If
        ValreNia.RemotePollServer.EndPolling(My.Resources.Localization.ResponseWare_PollingClosedMessage)
    End Sub

    ''' <summary>
    ''' Builds an RWCorrectAnswerInfo that matches the question type and sends it only when one was
    ''' built. Its only caller, EndPolling, has already checked the ResponseWare connection.
    ''' </summary>
    Private Sub ShowCorrectAnswer(ByVal question As ITTQuestion)
        ' need to generate values for correct answer and hand off to responseware
        ' available questions are multichoice and numeric

        Dim correctAnswerInfo As RWCorrectAnswerInfo = Nothing

        ' Matching, ranking and any other type not listed send nothing.
        Select Case question.TPQuestionType
            Case TTQuestionType.SingleResponse, TTQuestionType.MultiResponse
                Dim q As MultiChoiceQuestion = DirectCast(question, MultiChoiceQuestion)

                ' Only the bullets of correct answers are sent, in answer order; a question
                ' without a correct answer sends nothing.
                If q.HasCorrectAnswer Then
                    Dim correctAnswers As New List(Of String)
                    For i As Integer = 0 To q.AnswerCount - 1
                        If q.Answers(i).IsCorrect Then
                            correctAnswers.Add(q.GetBullet(q.Answers(i)))
                        End If
                    Next
                    correctAnswerInfo = New RWCorrectAnswerInfo(correctAnswers)
                End If

            Case TTQuestionType.ShortAnswer
                Dim q As ShortAnswerQuestion = DirectCast(question, ShortAnswerQuestion)

                ' Every keyword is sent as an accepted answer.
                If q.KeywordCount > 0 Then
                    Dim correctKeyValueWords As New List(Of String)
                    For i As Integer = 0 To q.KeywordCount - 1
                        correctKeyValueWords.Add(q.Keywords(i))
                    Next
                    correctAnswerInfo = New RWCorrectAnswerInfo(correctKeyValueWords)
                End If

            Case TTQuestionType.Numeric
                Dim q As NumericResponseQuestion = DirectCast(question, NumericResponseQuestion)

                ' CorrectOnly sends one value, RangeOnly a minimum and a maximum, and
                ' CorrectAndRange both; any other value type sends nothing.
                Select Case q.NumericValueType


                    Case NumericResponseValueType.CorrectOnly
                        Dim acceptableValues As New List(Of String)
                        acceptableValues.Add(q.AcceptableValue.ToString)
                        correctAnswerInfo = New RWCorrectAnswerInfo(acceptableValues)

                    Case NumericResponseValueType.RangeOnly
                        Dim min As String = q.MinimumValue.ToString
                        Dim max As String = q.MaximumValue.ToString
                        correctAnswerInfo = New RWCorrectAnswerInfo(min, max)

                    Case NumericResponseValueType.CorrectAndRange
                        Dim acceptableValues As New List(Of String)
                        acceptableValues.Add(q.AcceptableValue.ToString)
                        Dim min As String = q.MinimumValue.ToString
                        Dim max As String = q.MaximumValue.ToString
                        correctAnswerInfo = New RWCorrectAnswerInfo(acceptableValues, min, max)

                End Select

            Case TTQuestionType.HotSpot
                Dim q As Lorvonia.TTSessionLibrary.HotSpotQuestion = DirectCast(question, Lorvonia.TTSessionLibrary.HotSpotQuestion)


                ' A hot spot without areas sends nothing.
                If Not q.Areas Is Nothing AndAlso q.Areas.Count > 0 Then
                    correctAnswerInfo = New RWCorrectAnswerInfo(BuildCorrectAnswerRectangles(q))
                End If

            Case TTQuestionType.Essay
                ' nothing?

            Case TTQuestionType.M2M
                ' nothing?

        End Select

        If correctAnswerInfo IsNot Nothing Then
            _responseWareServer.ShowCorrectAnswer(correctAnswerInfo)
        End If
    End Sub

#Region " Display Results "

    ' take results from View Results and send them off.
    ' this assumes that the calculation of the correct answer indicator will be done on the PC side
    Public Sub ShowResults(results As Lorvonia.TTSessionLibrary.TTResults, divisor As Integer, showPercent As Boolean, colors As List(Of List(Of Integer)))
        ' Does nothing while ResponseWare is disconnected; GenerateRWResults derives the chart
        ' values.
        Repository.TTLog.LogTrace(Repository.TTLog.LogEventType.Startup)

        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            Me._responseWareServer.ShowResults(GenerateRWResults(results, divisor, showPercent, colors))
        End If
    End Sub

    ''' <summary>
    ''' Produces one chart value per result, in result order, colored by the entry at the same index
    ''' of colors, so colors needs an entry for every result. With showPercent the value is a
    ''' fraction: 15 responses with a divisor of 60 give 0.25, and a divisor of 0 gives 0.0 for
    ''' every bar instead of dividing. Without showPercent the raw count is sent as an Integer.
    ''' </summary>
    Private Function GenerateRWResults(results As Lorvonia.TTSessionLibrary.TTResults, divisor As Integer, showPercent As Boolean, colors As List(Of List(Of Integer))) As RWResults
        Dim chartResults As New RWResults
        Dim chartValue As RWChartDataValue
        For resultIndex As Integer = 0 To results.Results.Count - 1
            Dim result As Lorvonia.TTSessionLibrary.TTResult = results.Results(resultIndex)
            If showPercent Then
                If divisor = 0 Then
                    chartValue = New RWChartDataValue(0.0, colors(resultIndex), result.Name)
                Else
                    ' VB's / operator divides as Double, so a count of 7 over a divisor of 8 gives
                    ' 0.875, not 0.
                    Dim resultPercent As Double = result.Count / divisor
                    chartValue = New RWChartDataValue(resultPercent, colors(resultIndex), result.Name)
                End If
            Else
                chartValue = New RWChartDataValue(CInt(result.Count), colors(resultIndex), result.Name)
            End If
            chartResults.Values.Add(chartValue)
        Next resultIndex

        Return chartResults
    End Function

#End Region

    ''' <summary>
    ''' Nothing is sent while disconnected. A Nothing destination sends the chat to the whole
    ''' session, while SendDeviceMessage addresses one participant.
    ''' </summary>
    Public Sub SendSessionMessage(ByVal Message As String)
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            Me._responseWareServer.SendChat(Nothing, Message)
        End If
    End Sub
    Public Sub SendDeviceMessage(ByVal Destination As String, ByVal Message As String)
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            Me._responseWareServer.SendChat(Destination, Message)
        End If
    End Sub
    ''' <summary>
    ''' Alerts use server calls separate from chat, and like chat they are skipped silently while
    ''' disconnected.
    ''' </summary>
    Public Sub SendSessionAlert(ByVal Message As String)
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            Me._responseWareServer.SendSessionAlert(Message)
        End If
    End Sub
    Public Sub SendDeviceAlert(ByVal Destination As String, ByVal Message As String)
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            Me._responseWareServer.SendParticipantAlert(Destination, Message)
        End If
    End Sub


    ''' <summary>
    ''' Private, so Create is the only caller. The update timer is bound to the sync object so
    ''' Elapsed runs on that object's thread, and its first tick after three seconds starts the
    ''' update thread.
    ''' </summary>
    Private Sub New(ByVal oControl As System.ComponentModel.ISynchronizeInvoke)
        MyBase.New()
        Me.oSyncObject = oControl

        Me.oChannelManager = New TTChannelManager(Me)
        Me.oUpdateTimer = New Timers.Timer(3000)
        Me.oUpdateTimer.SynchronizingObject = Me.oSyncObject
        Me.oUpdateTimer.Start()


        ' Built before RIDeviceStart creates the receivers.
        DeviceLanguage.BuildCharacterMappings()

        ' If the remote poll server fails to start, the error is logged and remote poll is
        ' disabled in the settings, so construction continues without it.
        If Common.m_oSettings.EnableRemotePoll Then
            Try
                ValreNia.RemotePollServer.StartServer(Common.m_oSettings.RemotePollPort)
            Catch ex As Exception
                Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, "Error starting RemotePoll", CYVIRO.TTExceptionForm.RecursiveExceptionText(ex, 3))
                Common.m_oSettings.EnableRemotePoll = False
            End Try
        End If

        ' Creates the receiver objects and sets bNeedsUpdated, so the update thread's first pass
        ' scans for devices.
        Me.RIDeviceStart()

    End Sub

    Private _ParticipantList As TTParticipantList = Nothing

    Public Property ParticipantList() As TTParticipantList
        Get
            Return Me._ParticipantList
        End Get
        Set(ByVal value As TTParticipantList)
            ' Setting the list also gives it to the simulator.
            Me._ParticipantList = value
            Me.oSimulated.ParticipantList = _ParticipantList
        End Set
    End Property

    ''' <summary>
    ''' Source names used for ResponseWare and remote poll responses in place of a receiver serial
    ''' number.
    ''' </summary>
    Public Const kRWWeb As String = "ResponseWare"
    Public Const kRemotePoll As String = "RemotePoll"

    ''' <summary>
    ''' Creates whichever of the three receiver objects is missing. A constructor that throws leaves
    ''' its field Nothing, and for RIDevices it also clears FTDISupport. Unlike RIDeviceStart, it
    ''' does not request a device rescan.
    ''' </summary>
    Friend Sub RIDeviceRestart()

        Try
            If Me.oRIDevice Is Nothing Then
                Me.oRIDevice = New RIDevices()
                Me.bFTDISupport = True
            End If

        Catch ex As Exception
            Me.bFTDISupport = False
            Me.oRIDevice = Nothing

        End Try

        Try
            If Me.oHIDDevices Is Nothing Then
                Me.oHIDDevices = New HIDDevices(Me)
            End If

        Catch ex As Exception
            Me.oHIDDevices = Nothing

        End Try

        Try

            If Me.oRCAW Is Nothing Then
                Me.oRCAW = New RCAW_01.RCAW01()
            End If

        Catch ex As Exception
            Me.oRCAW = Nothing
        End Try

    End Sub


    ''' <summary>
    ''' Same as RIDeviceRestart, except that a newly created RIDevices or HIDDevices object sets
    ''' bNeedsUpdated so UpdateWorker rescans. It returns True even when every constructor failed.
    ''' </summary>
    Public Function RIDeviceStart() As Boolean

        Try
            If Me.oRIDevice Is Nothing Then
                Me.oRIDevice = New RIDevices()
                Me.bNeedsUpdated = True

                Me.bFTDISupport = True
            End If

        Catch ex As Exception
            Me.bFTDISupport = False
            Me.oRIDevice = Nothing

        End Try

        Try
            If Me.oHIDDevices Is Nothing Then
                Me.oHIDDevices = New HIDDevices(Me)
                Me.bNeedsUpdated = True
            End If

        Catch ex As Exception
            Me.oHIDDevices = Nothing

        End Try

        Try

            If Me.oRCAW Is Nothing Then
                Me.oRCAW = New RCAW_01.RCAW01()
            End If

        Catch ex As Exception
            Me.oRCAW = Nothing
        End Try

        Return True


    End Function


    ''' <summary>
    ''' Dropping the WithEvents reference also detaches its handlers; no shutdown call is made.
    ''' </summary>
    Private Sub RIDeviceStop()

        Me.oRIDevice = Nothing

    End Sub

    ''' <summary>
    ''' Copies the current receiver settings to the simulator and starts it with sValid;
    ''' StartPolling calls it before zeroing the modes.
    ''' </summary>
    Private Sub SimulateData(ByVal simulatedQuestionType As Lorvonia.TTSessionLibrary.TTQuestionType)
        Me.oSimulated.QuestionType = simulatedQuestionType
        Me.oSimulated.ReceiveMode = Me.iReceiverMode Or RIDevices.ReceiverModes.CheckSumValidation
        Me.oSimulated.AdvancedReceiveMode = Me.iAdvancedReceiverMode
        Me.oSimulated.ZeroBased = Me.bZeroBased
        Me.oSimulated.AllowDuplicates = bAllowDuplicates

        Me.oSimulated.Start(sValid)
    End Sub

    Public ReadOnly Property RWWConnected() As Boolean
        Get
            If _responseWareServer Is Nothing Then Return False
            Return _responseWareServer.IsConnected
        End Get
    End Property

    Public ReadOnly Property SessionID() As String
        Get
            If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
                Return _responseWareServer.SessionId
            End If
            Return ""
        End Get

    End Property

    Public ReadOnly Property RWWLoginName() As String
        Get
            If _responseWareServer Is Nothing OrElse Not _responseWareServer.IsConnected Then
                Return ""
            End If
            ' Joins the logged-in host's first and last names with a single space.
            Return _responseWareServer.FirstName + " " + _responseWareServer.LastName
        End Get

    End Property

    Public ReadOnly Property RWWState() As ResponseWareServer.ResponseWareState
        Get
            If _responseWareServer Is Nothing Then
                Return ResponseWareServer.ResponseWareState.NO_SESSION
            End If
            Return _responseWareServer.CurrentState
        End Get
    End Property

    ''' <summary>
    ''' Resets the ResponseWare session and forgets cached participant details only while connected,
    ''' and returns whether it did so.
    ''' </summary>
    Private Function RWWReset() As Boolean
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
            Me._responseWareServer.ResetSession(Nothing)
            Me._RWWUserDataList.Clear()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Resets both the ResponseWare and remote poll sessions and clears the sent-pulse record, so
    ''' each pulse device's cached user data is raised again with its next response.
    ''' </summary>
    Public Sub ResetSession()
        RWWReset()

        ValreNia.RemotePollServer.ResetSession(Nothing)
        _sentPulseUserData.Clear()

    End Sub

    ''' <summary>
    ''' A participant clearing their answer becomes a ClearResponse followed by an empty NewResponse
    ''' for the same device.
    ''' </summary>
    Private Sub ResponseWareServer_ClearResponse(ByVal deviceId As String, ByVal timeStamp As DateTime) Handles _responseWareServer.ClearResponseReceived
        CallClearResponse(deviceId)
        ' need new response so that NEW appears on screen
        CallNewResponse(kRWWeb, deviceId, String.Empty)
    End Sub

#Region "Send Pulse User Data"
    ' to be sure that wap user data is sent after the wap response and that pulse data is sent before the feedback
    ' appears for that device (i.e. before another response is counted for that deviceid)


    Private Sub CheckResponseWareUserData(ByVal deviceId As String)
        ' Device ids are upper-cased as keys, matching ResponseWareServerNewUserData. Cached
        ' details are raised once, with the device id in its original case, and then removed. User
        ' data is therefore posted before the response or chat that triggered the check.
        Dim uDeviceId As String = UCase(deviceId)
        If _RWWUserDataList.ContainsKey(uDeviceId) Then
            Dim userData As RWWUserData = _RWWUserDataList(uDeviceId)
            _RWWUserDataList.Remove(uDeviceId)
            CallNewUserData(kRWWeb, userData.DeviceID, userData.FirstName, userData.LastName, userData.UserID, userData.Email)
        End If
    End Sub


#End Region

    ''' <summary>
    ''' ResponseWare answers are ignored outside a poll. In multi-response polls the earlier answer
    ''' is cleared before the new one is posted, so the latest message replaces it.
    ''' </summary>
    Private Sub ResponseWareServerNewResponse(ByVal DeviceID As String, ByVal Response As String, ByVal Time As DateTime) Handles _responseWareServer.ResponseReceived

        If iPollingMode = TPPollingMode.Closed Then
            Exit Sub
        End If

        If iPollingMode = TPPollingMode.MultiResponse Then
            CallClearResponse(DeviceID)
        End If

        If (Response IsNot Nothing) Then Response = Response.Trim()


        CheckResponseWareUserData(DeviceID)
        If iPollingMode = TPPollingMode.FIB Then
            CallNewResponse(kRWWeb, DeviceID, Response)
        Else
            CallNewResponse(kRWWeb, DeviceID, Response)
        End If
    End Sub

    ''' <summary>
    ''' Hot-spot taps arrive as RWPoint and are posted as PointF, with the same closed-poll and
    ''' multi-response handling as text answers.
    ''' </summary>
    Private Sub ResponseWareServerNewPointResponse(ByVal DeviceID As String, ByVal Response As RWPoint, ByVal Time As DateTime) Handles _responseWareServer.PointResponseReceived

        If iPollingMode = TPPollingMode.Closed Then
            Exit Sub
        End If

        If iPollingMode = TPPollingMode.MultiResponse Then
            CallClearResponse(DeviceID)
        End If

        CheckResponseWareUserData(DeviceID)
        If iPollingMode = TPPollingMode.FIB Then
            CallNewPointResponse(kRWWeb, DeviceID, New PointF(Response.x, Response.y))
        Else
            CallNewPointResponse(kRWWeb, DeviceID, New PointF(Response.x, Response.y))
        End If

    End Sub

    Private Sub RemotePollServer_ClientsChanged()
        ' A change in remote poll clients refreshes the channel manager's device lists.
        ChannelManager.RaiseEventDevicesChanged()
    End Sub
    Private Sub RemotePollServer_ResponseReceived(ByVal response As ValreNia.Messages.ResponseModel)
        ' Remote poll answers are ignored outside a poll, or when the model or its list of
        ' responses is Nothing.
        If iPollingMode = TPPollingMode.Closed OrElse response Is Nothing OrElse response.responses Is Nothing Then
            Exit Sub
        End If

        If iPollingMode = TPPollingMode.MultiResponse Then
            CallClearResponse(response.deviceId)
        End If

        ' The list is joined with no separator, so the entries A and C become "AC". An answer
        ' without a device id is dropped, after any multi-response clear has already been posted.
        Dim sResponse As String = Join(response.responses.ToArray, "")
        If (sResponse IsNot Nothing) Then sResponse = sResponse.Trim()
        If Not String.IsNullOrEmpty(response.deviceId) Then
            If iPollingMode = TPPollingMode.FIB Or iPollingMode = TPPollingMode.MultiResponse Then
                CallNewResponse(kRemotePoll, response.deviceId, sResponse)
            Else
                CallNewResponse(kRemotePoll, response.deviceId, sResponse)
            End If
        End If

    End Sub


    ' this is live data being collected by responseware
    ' presumably it will be upodated while in polling mode.

    Private Sub ResponseWareServerNewUserData(ByVal DeviceID As String, ByVal FirstName As String, ByVal LastName As String, ByVal UserID As String, ByVal email As String) Handles _responseWareServer.UserInfoReceived
        ' Replaces any cached details for the device. In test-data polls the details are also
        ' raised at once; the cache entry stays, so the device's next response or chat raises them
        ' again through CheckResponseWareUserData.
        Dim uDeviceId As String = UCase(DeviceID)
        Dim userData As New RWWUserData(DeviceID, FirstName, LastName, UserID, email)
        If _RWWUserDataList.ContainsKey(uDeviceId) Then
            _RWWUserDataList(uDeviceId) = userData
        Else
            _RWWUserDataList.Add(uDeviceId, userData)
        End If

        If iPollingMode = TPPollingMode.TestData Then
            CallNewUserData(kRWWeb, DeviceID, FirstName, LastName, UserID, email)
        End If
    End Sub

    ''' <summary>
    ''' Maps the server's participant event type strings to session event objects; unknown types and
    ''' a Nothing event are ignored.
    ''' </summary>
    Private Sub ResponseWareServerNewEvent(ByVal participantEvent As RWParticipantEventInfo) Handles _responseWareServer.ParticipantEventReceived
        If participantEvent Is Nothing Then
            Exit Sub
        End If

        Dim ttEvent As ITTEvent
        Select Case participantEvent.EventType
            Case "JOINED_SESSION"
                ttEvent = New JoinedSessionEvent(participantEvent.DeviceId, participantEvent.DeviceType, participantEvent.AppVersion, participantEvent.DeviceOsVersion)

            Case "LEFT_SESSION"
                ttEvent = New ExitedSessionEvent(participantEvent.DeviceId)

            Case "REJOINED_SESSION"
                ttEvent = New RejoinedSessionEvent(participantEvent.DeviceId, participantEvent.DeviceType, participantEvent.AppVersion, participantEvent.DeviceOsVersion)

            Case "EXITED_APPLICATION"   ' should be labeled "Exited Video Mode"
                ttEvent = New ExitedApplicationEvent(participantEvent.DeviceId)

            Case "REENTERED_APPLICATION"   ' should be labeled "Reentered Video Mode"
                ttEvent = New ReenteredApplicationEvent(participantEvent.DeviceId)

            Case "RECOVERED_TEST"
                ttEvent = New RecoveredTestEvent(participantEvent.DeviceId)

            Case Else
                ttEvent = Nothing
        End Select

        If Not ttEvent Is Nothing Then
            CallNewEvent(ttEvent)
        End If
    End Sub

    Private Sub ResponseWareServerNewMessage(ByVal DeviceID As String, ByVal Message As String, ByVal timeStamp As DateTime) Handles _responseWareServer.PublicChatReceived
        ' User data cached for the device is posted before its chat message.
        CheckResponseWareUserData(DeviceID)
        CallNewChat(kRWWeb, DeviceID, Message, timeStamp)
    End Sub

    ''' <summary>
    ''' A participant's private chat is treated as feedback and follows the feedback routing.
    ''' </summary>
    Private Sub ResponseWareServerNewFeedback(ByVal DeviceID As String, ByVal Message As String, ByVal timeStamp As DateTime) Handles _responseWareServer.PrivateChatReceived
        CheckResponseWareUserData(DeviceID)
        CallNewFeedback(kRWWeb, DeviceID, Message, timeStamp)
    End Sub

    ''' <summary>
    ''' Blocks in CallErrorMessage until the reconnect dialog closes, so a RECONNECT answer reaches
    ''' the server through the ByRef response. If nobody listens yet, response keeps its incoming
    ''' value.
    ''' </summary>
    Private Sub ResponseWareServerServerDisconnected(ByRef response As String) Handles _responseWareServer.ServerDisconnected
        ChannelManager.RaiseEventDevicesChanged()
        CallErrorMessage(TTResponseSourceCodes.AttempReconnectPrompt, ERR_RWHostDisconnect, response)
    End Sub

    ''' <summary>
    ''' An authentication timeout refreshes the device lists and then shows the timeout dialog.
    ''' </summary>
    Private Sub ResponseWareServerAuthenticationTimeout() Handles _responseWareServer.AuthenticationTimeout
        ChannelManager.RaiseEventDevicesChanged()


        CallErrorMessage(TTResponseSourceCodes.ConnectionTimeout, Nothing, Nothing)
    End Sub

    Public Const ERR_RWHostDisconnect As String = "RWHOSTDISCONNECT"

    ''' <summary>
    ''' Processing errors from the server become the BadMessage dialog, showing the raw data.
    ''' </summary>
    Private Sub ResponseWareServerProccessingError(ByVal data As String) Handles _responseWareServer.ProccessingError
        CallErrorMessage(TTResponseSourceCodes.BadMessage, data, Nothing)
    End Sub

    Private Sub ResponseWareServerErrorLog(ByVal logText As String, ByVal body As String) Handles _responseWareServer.ErrorLogEvent
        Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.ErrorMessage, logText, body)
    End Sub

    ''' <summary>
    ''' Ordinary server log lines are written with the Startup event type, and errors with
    ''' ErrorMessage.
    ''' </summary>
    Private Sub ResponseWareServerLog(ByVal logText As String, ByVal body As String) Handles _responseWareServer.LogEvent
        Repository.TTLog.LogMessage(Repository.TTLog.LogEventType.Startup, logText, body)
    End Sub

    ''' <summary>
    ''' Only failed chat sends are reported. The message is cast according to its type string, and
    ''' for both chat kinds MESSAGE_TOO_LONG and PARTICIPANT_NOT_IN_SESSION map to their own codes,
    ''' with anything else becoming RWWUnknownMessageError. Other failed message types are ignored.
    ''' </summary>
    Private Sub ResponseWareServerFailedMessageSend(ByVal failedMessage As TurningCommMessage) Handles _responseWareServer.FailedMessageSend
        Select Case failedMessage.type
            Case "PARTICIPANT_CHAT_MESSAGE"
                Dim chatMessage As ParticipantChatMessage = DirectCast(failedMessage, ParticipantChatMessage)
                Select Case failedMessage.Result.Failure
                    Case ErrorCodes.MESSAGE_TOO_LONG
                        CallFailedChatSendDel(TTResponseSourceCodes.RWWMessageTooLong, chatMessage.message)

                    Case ErrorCodes.PARTICIPANT_NOT_IN_SESSION
                        CallFailedChatSendDel(TTResponseSourceCodes.RWWParticipantNotInSession, chatMessage.message)

                    Case Else
                        CallFailedChatSendDel(TTResponseSourceCodes.RWWUnknownMessageError, chatMessage.message)
                End Select

            Case "SESSION_CHAT_MESSAGE"
                Dim sessMessage As SessionChatMessage = DirectCast(failedMessage, SessionChatMessage)
                Select Case failedMessage.Result.Failure
                    Case ErrorCodes.MESSAGE_TOO_LONG
                        CallFailedChatSendDel(TTResponseSourceCodes.RWWMessageTooLong, sessMessage.message)

                    Case ErrorCodes.PARTICIPANT_NOT_IN_SESSION
                        CallFailedChatSendDel(TTResponseSourceCodes.RWWParticipantNotInSession, sessMessage.message)

                    Case Else
                        CallFailedChatSendDel(TTResponseSourceCodes.RWWUnknownMessageError, sessMessage.message)
                End Select
        End Select
    End Sub
#End Region

#End Region
#Region "  Pulse Reciever Support  "
#Region "Send Pulse User Data"
    ' to be sure that wap user data is sent after the wap response and that pulse data is sent before the feedback
    ' appears for that device (i.e. before another response is counted for that deviceid)

    Private _PulseUserData As New SortedList(Of String, String)
    ''' <summary>
    ''' _PulseUserData caches each pulse device's user info by device id, and _sentPulseUserData
    ''' marks devices whose info has been raised. Unlike the ResponseWare cache, these keys are not
    ''' upper-cased.
    ''' </summary>
    Private _sentPulseUserData As New SortedList(Of String, Boolean)

    ''' <summary>
    ''' Raises cached user info at most once per device until ResetSession or
    ''' EnteringPresentationApp clears the marks. pulseReceiver_UserData marks a device as sent when
    ''' it stores the info, so this path fires only after such a clear. Example: device 7 sends user
    ''' data, the session resets, and device 7's next response first raises NewUserData with only
    ''' UserInfo filled.
    ''' </summary>
    Private Sub CheckPulseUserData(ByVal source As String, ByVal deviceId As String)

        If Not _sentPulseUserData.ContainsKey(deviceId) Then
            If _PulseUserData.ContainsKey(deviceId) Then
                CallNewUserData(source, deviceId, Nothing, Nothing, _PulseUserData(deviceId), Nothing)
                _sentPulseUserData.Add(deviceId, True)
            End If
        End If
    End Sub
#End Region

    Public ReadOnly Property PulseSerialNumber() As String
        Get
            If pulseReceiver Is Nothing Then Return Nothing
            Return pulseReceiver.SerialNumber
        End Get
    End Property

    Public ReadOnly Property PulseVersion() As String
        Get
            If pulseReceiver Is Nothing Then Return Nothing
            Return pulseReceiver.Version
        End Get
    End Property

    Public ReadOnly Property HasPresentationPulseReceiver() As Boolean
        Get
            Return (Not pulseReceiver Is Nothing)
        End Get
    End Property


    Public ReadOnly Property HasSelfPacedPulseReceiver() As Boolean
        Get
            ' True only when a pulse receiver is attached and it reports self-paced support.
            If (Not pulseReceiver Is Nothing AndAlso pulseReceiver.SupportsSelfPaced()) Then
                Return True
            End If
            Return False
        End Get
    End Property


    ' pass to and from driver

    Public Property PulseJoinCode() As Integer
        Get
            ' Without a receiver, the value from settings is reported. The setter first changes
            ' the receiver library's default code; CShort limits it to -32768 through 32767 and
            ' throws OverflowException outside that range. With a receiver attached, the change
            ' runs inside the modal progress dialog, which shows the shutdown-clickers text.
            If Not pulseReceiver Is Nothing Then
                Return pulseReceiver.JoinCode
            Else
                Return Common.m_oSettings.PulseJoinCode
            End If
        End Get
        Set(value As Integer)
            EvdeVio.PulseReceiver.DefaultJoinCode = CShort(value)
            If Not pulseReceiver Is Nothing Then
                Dim updateJoinCode As PulseChannelChange = New PulseChannelChange(pulseReceiver, value, Me.ChannelManager)
                Dim oDlg As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm()

                ' setting a process will close the dialog once it's done processing
                oDlg.ProgressProcess = updateJoinCode
                oDlg.StartProgressModal(My.Resources.Localization.ShutdownPulseClickerMessage, False)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pulse events reuse the HID handlers, so they get the same packet checks and closed-poll
    ''' filtering once any pending user data has been raised.
    ''' </summary>
    Private Sub pulseReceiver_Feedback(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Feedback As String) Handles pulseReceiver.Feedback
        CheckPulseUserData(ReceiverID, DeviceID)
        oHIDDevices_Feedback(ReceiverID, DeviceID, Feedback)
    End Sub

    Private Sub pulseReceiver_MultiDigitResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles pulseReceiver.MultiDigitResponse
        CheckPulseUserData(ReceiverID, DeviceId)
        oHIDDevices_MultiDigitResponse(ReceiverID, DeviceId, Response)
    End Sub

    Private Sub pulseReceiver_Response(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles pulseReceiver.Response
        CheckPulseUserData(ReceiverID, DeviceId)
        oHIDDevices_Response(ReceiverID, DeviceId, Response)
    End Sub

    Private Sub pulseReceiver_TestResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Question As Integer, ByVal Response As String) Handles pulseReceiver.TestResponse
        CheckPulseUserData(ReceiverID, DeviceId)
        CallNewTestPulseResponse(ReceiverID, DeviceId, Question, Response)
    End Sub

    ''' <summary>
    ''' Stores the info and marks the device as sent, so CheckPulseUserData does not repeat it, then
    ''' forwards to the HID user-data handler, which verifies the packet.
    ''' </summary>
    Private Sub pulseReceiver_UserData(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String) Handles pulseReceiver.UserData
        If _PulseUserData.ContainsKey(Deviceid) Then
            _PulseUserData(Deviceid) = UserInfo
        Else
            _PulseUserData.Add(Deviceid, UserInfo)
        End If

        If Not _sentPulseUserData.ContainsKey(Deviceid) Then
            _sentPulseUserData.Add(Deviceid, True)
        End If

        oHIDDevices_UserData(ReceiverID, Deviceid, FName, LName, UserInfo)
    End Sub

    ''' <summary>
    ''' Clears only the receiver currently held; setting the WithEvents field to Nothing also
    ''' detaches its handlers.
    ''' </summary>
    Private Sub PulseReceiver_Removed(ByVal sender As TTPulseReceiver) Handles pulseReceiver.Removed
        If pulseReceiver Is sender Then
            pulseReceiver = Nothing
            ChannelManager.RaiseEventDevicesChanged()
        End If
    End Sub

    Private Class PulseShutdown
        Implements CYVIRO.frmProgress.ProgressCallback

        ''' <summary>
        ''' Progress callback run by the modal progress dialog. Cancel does nothing and this class
        ''' never raises the progress events, so the dialog gets no progress updates from it.
        ''' </summary>
        Friend pulseReceiver As TTPulseReceiver
        Sub New(ByVal receiver As TTPulseReceiver)
            Me.pulseReceiver = receiver
        End Sub

        Public Sub Cancel() Implements CYVIRO.frmProgress.ProgressCallback.Cancel
        End Sub

        Public Sub Process() Implements CYVIRO.frmProgress.ProgressCallback.Process
            If Not pulseReceiver Is Nothing Then
                pulseReceiver.ShutdownClickers()
            End If
        End Sub

        Public Event UpdateProgress As CYVIRO.frmProgress.ProgressCallback.UpdateProgressEventHandler Implements CYVIRO.frmProgress.ProgressCallback.UpdateProgress
        Public Event UpdateProgressText As CYVIRO.frmProgress.ProgressCallback.UpdateProgressTextEventHandler Implements CYVIRO.frmProgress.ProgressCallback.UpdateProgressText
    End Class

    ' use this when changing the join code
    Private Class PulseChannelChange
        Implements CYVIRO.frmProgress.ProgressCallback

        ''' <summary>
        ''' Same callback shape as PulseShutdown, carrying the new join code and the channel manager
        ''' to notify.
        ''' </summary>
        Friend pulseReceiver As TTPulseReceiver
        Friend joinCode As Integer
        Friend targetChannelManager As TTChannelManager
        Sub New(ByVal receiver As TTPulseReceiver, ByVal newCode As Integer, ByVal chManager As TTChannelManager)
            Me.pulseReceiver = receiver
            Me.joinCode = newCode
            Me.targetChannelManager = chManager
        End Sub

        Public Sub Cancel() Implements CYVIRO.frmProgress.ProgressCallback.Cancel
        End Sub

        ''' <summary>
        ''' Assigning JoinCode on the receiver performs the change, and devices-changed is raised
        ''' afterwards so channel displays refresh.
        ''' </summary>
        Public Sub Process() Implements CYVIRO.frmProgress.ProgressCallback.Process
            If Not pulseReceiver Is Nothing Then
                pulseReceiver.JoinCode = joinCode
                If Not targetChannelManager Is Nothing Then
                    targetChannelManager.RaiseEventDevicesChanged()
                End If
            End If
        End Sub

        Public Event UpdateProgress As CYVIRO.frmProgress.ProgressCallback.UpdateProgressEventHandler Implements CYVIRO.frmProgress.ProgressCallback.UpdateProgress
        Public Event UpdateProgressText As CYVIRO.frmProgress.ProgressCallback.UpdateProgressTextEventHandler Implements CYVIRO.frmProgress.ProgressCallback.UpdateProgressText
    End Class


    ' allow the interface to shutdown all clickers
    Public Sub ShutdownPulseClickers()
        ' Does nothing without a pulse receiver; otherwise the shutdown runs inside the modal
        ' progress dialog.
        If Not pulseReceiver Is Nothing Then
            Dim shutdownClickers As PulseShutdown = New PulseShutdown(pulseReceiver)
            Dim oDlg As CYVIRO.frmProgress = CYVIRO.frmProgress.GetForm()
            ' setting a process will close the dialog once it's done processing
            oDlg.ProgressProcess = shutdownClickers
            oDlg.StartProgressModal(My.Resources.Localization.ShutdownPulseClickerMessage, False)
        End If
    End Sub

#End Region
    '  redesign the RIDevices... after getting the first basic thing working.
#Region "   Update Support Functions  "

    ''' <summary>
    ''' True while UpdateWorker rescans; StartRIDevicePolling returns at once while it is set.
    ''' </summary>
    Friend bUpdating As Boolean = False

    ''' <summary>
    ''' Created with the instance but started only by CheckUpdate, from the first timer tick.
    ''' </summary>
    Private oUpdateThread As New Thread(AddressOf UpdateWorker)

    ''' <summary>
    ''' Loops forever on its own thread, checking bNeedsUpdated every 100 ms. On a request it blocks
    ''' StartRIDevicePolling, waits one second, clears the flag, stops RIDevices polling and has the
    ''' channel manager rescan devices. It then restores either polling or user-data listening. A
    ''' request made during the one-second wait is folded into the current pass. These receiver
    ''' calls run on this worker thread, not on oSyncObject's.
    ''' </summary>
    Private Sub UpdateWorker()

        Do

            If Me.bNeedsUpdated Then
                Me.bUpdating = True
                Thread.Sleep(1000)
                Me.bNeedsUpdated = False

                If oRIDevice IsNot Nothing Then
                    oRIDevice.EndPolling()
                End If

                Me.oChannelManager.UpdateDevices()

                bUpdating = False

                If Me.IsPolling Then
                    Me.StartRIDevicePolling()
                Else
                    Me.ListenForUserData()
                End If
            End If
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' Only an unstarted thread is started, so every later tick does nothing here.
    ''' </summary>
    Private Sub CheckUpdate()
        If Me.oUpdateThread.ThreadState = System.Threading.ThreadState.Unstarted Then
            Me.oUpdateThread.Start()
        End If
    End Sub

#End Region
#Region "Standard Devices   "

    Private Sub oRIDevice_QuestionData(ByVal SerialNumber As String, ByVal DeviceID As String, ByVal Feedback As String) Handles oRIDevice.Feedback
        ' Feedback packets that Common.VerifyPacket rejects are dropped; accepted ones are stamped
        ' with the current time.
        If Common.VerifyPacket(DeviceID, Nothing, Nothing, Feedback) Then
            CallNewFeedback(SerialNumber, DeviceID, Feedback, Now)
        End If
    End Sub

    ''' <summary>
    ''' Also serves the simulator. A lone "?" is feedback. Any other multi-digit entry first clears
    ''' the device's earlier answer and then posts the new one, so the latest entry replaces it.
    ''' </summary>
    Private Sub oRIDevice_MultiDigitResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles oRIDevice.MultiDigitResponse, oSimulated.MultiDigitResponse
        If iPollingMode = TPPollingMode.Closed Then
            Exit Sub
        End If

        If Common.VerifyPacket(DeviceId, Response, Nothing, Nothing) Then
            If Response = "?" Then
                CallNewFeedback(ReceiverID, DeviceId, Response, Now)
            Else
                CallClearResponse(DeviceId)
                CallNewResponse(ReceiverID, DeviceId, Response)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Presentation commands pass through without the closed-poll or packet checks.
    ''' </summary>
    Private Sub oRIDevice_PresentationData(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Command As String) Handles oRIDevice.PresentationData
        CallNewPresentationData(ReceiverID, DeviceId, Command)
    End Sub

    ''' <summary>
    ''' Also serves the simulator: packets from the serial number "Simulated" are accepted even when
    ''' Common.VerifyPacket rejects them. Unlike the multi-digit path no ClearResponse is sent, and
    ''' "?" is treated as feedback.
    ''' </summary>
    Private Sub oRIDevice_Response(ByVal SerialNumber As String, ByVal DeviceID As String, ByVal Response As String) Handles oRIDevice.Response, oSimulated.Response
        If iPollingMode = TPPollingMode.Closed Then
            Exit Sub
        End If

        If Common.VerifyPacket(DeviceID, Response, Nothing, Nothing) OrElse SerialNumber = "Simulated" Then
            If Response = "?" Then
                CallNewFeedback(SerialNumber, DeviceID, Response, Now)
            Else
                CallNewResponse(SerialNumber, DeviceID, Response.Trim())
            End If
        End If
    End Sub

    ''' <summary>
    ''' The three text fields are concatenated for verification; these receivers supply no email.
    ''' </summary>
    Private Sub oRIDevice_UserData(ByVal SerialNumber As String, ByVal DeviceID As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String) Handles oRIDevice.UserData
        If Common.VerifyPacket(DeviceID, Nothing, FName + LName + UserInfo, Nothing) Then
            CallNewUserData(SerialNumber, DeviceID, FName, LName, UserInfo, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Stopping first keeps ticks from overlapping; after the first three-second tick the interval
    ''' drops to 100 ms.
    ''' </summary>
    Private Sub oUpdateTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles oUpdateTimer.Elapsed
        Me.oUpdateTimer.Stop()

        CheckUpdate()

        Me.oUpdateTimer.Interval = 100
        Me.oUpdateTimer.Start()
    End Sub

    ''' <summary>
    ''' The Static flag makes closing the timer, shutting down the receivers and disconnecting RCAW
    ''' happen once. Stopping the remote poll server, logging out of ResponseWare and aborting the
    ''' update thread run on every call. Errors from the RCAW disconnect are ignored.
    ''' </summary>
    Public Sub Dispose()
        Static bStopped As Boolean = False
        If bStopped = False Then
            If oUpdateTimer IsNot Nothing Then
                Me.oUpdateTimer.Close()
            End If

            If Not Me.oRIDevice Is Nothing Then
                Me.oRIDevice.Shutdown()
            End If
            If Not Me.oHIDDevices Is Nothing Then
                Me.oHIDDevices.Shutdown()
            End If

            If Not Me.oRCAW Is Nothing Then
                Try
                    Me.oRCAW.Disconnect()
                Catch ex As Exception

                End Try
            End If

            bStopped = True
        End If

        ' stop anything talking to the remote poll server 
        ValreNia.RemotePollServer.StopServer()

        ' stop anything talking to the resonsware work
        If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsLoggedIn Then
            _responseWareServer.Logout()
        End If

        Me.oUpdateThread.Abort()

    End Sub

    Private Sub oHIDDevices_Feedback(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Feedback As String) Handles oHIDDevices.Feedback
        ' Same verification and timestamping as the RIDevices feedback path.
        If Common.VerifyPacket(DeviceID, Nothing, Nothing, Feedback) Then
            CallNewFeedback(ReceiverID, DeviceID, Feedback, Now)
        End If
    End Sub

    ''' <summary>
    ''' Closed polls and rejected packets are dropped as in the RIDevices multi-digit path, and "?"
    ''' is again treated as feedback.
    ''' </summary>
    Private Sub oHIDDevices_MultiDigitResponse(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles oHIDDevices.MultiDigitResponse
        If iPollingMode = TPPollingMode.Closed Then
            Exit Sub
        End If

        If Common.VerifyPacket(DeviceId, Response, Nothing, Nothing) Then
            If Response = "?" Then
                CallNewFeedback(ReceiverID, DeviceId, Response, Now)
            Else
                ' sValidKeys keeps only the characters found in sValid, and it only decides whether the
                ' old answer is cleared. The unfiltered Response is what gets forwarded. With
                ' sValid "1234?", a response "19" gives sValidKeys "1", so the device's previous answer
                ' is cleared and then "19" is sent. A response "9" clears nothing but still sends
                ' "9".
                Dim sValidKeys As String = ""
                For X As Integer = 0 To Response.Length - 1
                    If sValid.Contains(Response.Chars(X)) Then
                        sValidKeys &= Response.Chars(X)
                    End If
                Next
                If Not String.IsNullOrEmpty(sValidKeys) Then
                    Me.CallClearResponse(DeviceId)
                End If
                CallNewResponse(ReceiverID, DeviceId, Response)
            End If
        End If
    End Sub

#End Region

#Region " RCAW "

    Public Event EnableRCAW()
    Public Event DisableRCAW()
    ''' <summary>
    ''' Login form kept for reuse. RaiseErrorMessage closes it before connection dialogs, and its
    ''' FormClosed event refreshes the device lists.
    ''' </summary>
    Private WithEvents oRWW As frmResponseWareLogin
    Public Sub EnableRCAWSessionMgt()
        ' EnableRCAW and DisableRCAW are raised only by these two methods, on the caller's thread.
        RaiseEvent EnableRCAW()
    End Sub
    Public Sub DisableRCAWSessionMgt()
        RaiseEvent DisableRCAW()
    End Sub
    ' probably only call as a result of an explicit call by the user
    Public Function ImportRCAWSessions() As List(Of TTSession)
        ' Reads stored polls from the RCAW device and turns each non-empty session slot into a new
        ' RCAW session. Slots 1 to 100 are read in turn, stopping early once the polls found reach
        ' the device's stored total; index 0 of oPolls is never filled. The device is disconnected
        ' whether or not the import succeeded, and a device rescan is requested afterwards.
        Dim iPollsFound As Integer
        Dim iTotalPolls As Integer
        Dim oSession As TTSession
        Dim oPolls(100) As List(Of RCAW_01.StoredPoll)
        Dim oReturnedSessions As New List(Of TTSession)

        Me.oChannelManager.RCAWDisable()

        ' Because of short-circuit evaluation, Connect is attempted only after Initialize
        ' succeeds.
        If oRCAW IsNot Nothing AndAlso oRCAW.Initialize("") AndAlso oRCAW.Connect() Then

            Dim iSessionCount As Integer = 0
            iPollsFound = 0

            iTotalPolls = oRCAW.GetNumberOfStoredPolls

            ' DoEvents keeps the UI responsive while the slot scan runs on the caller's thread.
            For X As Integer = 1 To 100
                Application.DoEvents()

                oPolls(X) = New List(Of RCAW_01.StoredPoll)()
                If oRCAW.GetSession(X, oPolls(X)) Then
                    iPollsFound += oPolls(X).Count
                    iSessionCount += 1

                    If iPollsFound >= iTotalPolls Then
                        Exit For
                    End If
                End If
            Next

            ' iSessionCount counts the sessions that answered. With none, an empty list is returned.
            If iSessionCount > 0 Then

                ' Each non-empty slot becomes one session, named from the localized prefix, the
                ' slot number and the current date and time with "/" and ":" replaced by "-". For
                ' example, slot 3 holding two polls yields two single-response questions numbered
                ' 1 and 2.
                For X As Integer = 1 To oPolls.Length - 1
                    Application.DoEvents()

                    If Not oPolls(X) Is Nothing AndAlso oPolls(X).Count > 0 Then
                        oSession = New TTSession(TTSessionType.RCAW)
                        oSession.Name = DisplayString(My.Resources.Localization.RCAWSession, "RCAW") & "  " & X & " " & Now.ToShortDateString.Replace("/", "-") & " " & Now.ToShortTimeString.Replace(":", "-")


                        For Y As Integer = 0 To oPolls(X).Count - 1
                            Dim oMC As MultiChoiceQuestion = oSession.AddQuestion(TTQuestionType.SingleResponse)
                            oMC.Text = My.Resources.Localization.Question & " " & (Y + 1)

                            ' Up to ten answers per poll. Each vote detail becomes a response for
                            ' answer number Z + 1, so votes under the first summary entry record
                            ' answer 1.
                            For Z As Integer = 0 To 9
                                If Not oPolls(X)(Y).VotesSummary(Z).ToString Is Nothing Then
                                    oMC.AddAnswer(oPolls(X)(Y).VotesSummary(Z).ToString)

                                    For ty As Integer = 0 To oPolls(X)(Y).VotesDetail(Z).Count - 1
                                        oMC.AddResponse(oPolls(X)(Y).VotesDetail(Z)(ty), Z + 1, Now)

                                    Next
                                End If
                            Next

                        Next

                        oReturnedSessions.Add(oSession)
                    End If
                Next

            End If

        End If

        If oRCAW IsNot Nothing Then oRCAW.Disconnect()
        ' Requests a device rescan through the shared m_oResponseSource.
        Common.m_oResponseSource.WorkerNeedsUpdated = True


        Return oReturnedSessions

    End Function

#End Region


#Region "  ResponseWareLogin  "

    Public Sub ShowResponseWareForm(ByVal bFIPSEnabled As Boolean)
        ' Does nothing for offline logins. A missing or disposed form is replaced with a new one
        ' bound to the shared ResponseWare server, then shown and brought to the front; the FIPS
        ' flag is recorded first.
        If Repository.Repository.isOfflineLogin Then
            Return
        End If
        Repository.TTLog.LogTrace(Repository.TTLog.LogEventType.Startup)
        IsFIPSCompliant = bFIPSEnabled
        If IsNothing(oRWW) OrElse oRWW.IsDisposed Then
            oRWW = New frmResponseWareLogin(_responseWareServer)
        End If


        oRWW.Show()
        oRWW.BringToFront()

    End Sub

    Public Sub HideResponseWareForm()
        If Not IsNothing(oRWW) AndAlso Not oRWW.IsDisposed Then
            oRWW.Close()
        End If
    End Sub

    Public ReadOnly Property IsResponseWareFormShowing() As Boolean
        Get
            ' A form in the middle of closing counts as not showing, even while it is still
            ' visible.
            If (oRWW IsNot Nothing) AndAlso (Not oRWW.IsClosing) Then
                Return oRWW.Visible
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property ResponseWareHandle() As System.IntPtr
        Get
            ' Reading Handle creates the form's window if it does not exist yet.
            If (oRWW IsNot Nothing) Then
                Return oRWW.Handle
            Else
                Return IntPtr.Zero
            End If
        End Get
    End Property

    Private Sub HandleResponseWareFormClosed() Handles oRWW.FormClosed
        ' may want to rename this event...OnResponseWareCLosed - it's main burpose is to detect whether the server is connected.
        ' maybe the question is better answered by asking if the oRWW object is null???????
        oChannelManager.RaiseEventDevicesChanged()

    End Sub

#End Region
#Region "   HIDDevices [2.4]   "

    Private Sub oHIDDevices_Response(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles oHIDDevices.Response
        ' No ClearResponse is posted here, unlike the multi-digit path; "?" becomes feedback.
        If iPollingMode = TPPollingMode.Closed Then
            Exit Sub
        End If

        If Common.VerifyPacket(DeviceId, Response, Nothing, Nothing) Then
            If Response = "?" Then
                CallNewFeedback(ReceiverID, DeviceId, Response, Now)
            Else
                CallNewResponse(ReceiverID, DeviceId, Response)
            End If
        End If
    End Sub

    Private Sub oHIDDevices_PresentationData(ByVal ReceiverID As String, ByVal DeviceId As String, ByVal Response As String) Handles oHIDDevices.PresentationData
        CallNewPresentationData(ReceiverID, DeviceId, Response)
    End Sub


    Private Sub oHIDDevices_UserData(ByVal ReceiverID As String, ByVal Deviceid As String, ByVal FName As String, ByVal LName As String, ByVal UserInfo As String) Handles oHIDDevices.UserData
        ' The names and info are concatenated for verification; these receivers supply no email.
        If Common.VerifyPacket(Deviceid, Nothing, FName + LName + UserInfo, Nothing) Then
            CallNewUserData(ReceiverID, Deviceid, FName, LName, Trim(UserInfo), Nothing)
        End If
    End Sub


#End Region
#Region " Test Driver Responses "

    Public Sub SendTestStartResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal iTestStartMode As LorvoniaHID.HIDDevice.TestStartMode, ByVal DeviceIndex As Integer)
        ' Test driver replies go to both receiver families when present: to HID through its inner
        ' oHID object, and to RIDevices directly. The methods below follow the same pattern.
        If Not oHIDDevices Is Nothing Then
            Me.oHIDDevices.oHID.SendTestStartResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, iTestStartMode, DeviceIndex)
        End If

        If Not oRIDevice Is Nothing Then Me.oRIDevice.SendTestStartResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, iTestStartMode, DeviceIndex)
    End Sub

    Public Sub SendTestVersionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal bVersionAccepted As Boolean, ByVal TotalQuestions As Integer)
        If Not oHIDDevices Is Nothing Then
            Me.oHIDDevices.oHID.SendTestVersionResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, bVersionAccepted, TotalQuestions)
        End If

        If Not oRIDevice Is Nothing Then Me.oRIDevice.SendTestVersionResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, bVersionAccepted, TotalQuestions)
    End Sub

    Public Sub SendTestUserIDVerifyResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal bUserIDAccepted As Boolean, ByVal TotalQuestions As Integer)
        If Not oHIDDevices Is Nothing Then
            Me.oHIDDevices.oHID.SendTestUserIDVerifyResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, bUserIDAccepted, TotalQuestions)
        End If

        If Not oRIDevice Is Nothing Then Me.oRIDevice.SendTestUserIDVerifyResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, bUserIDAccepted, TotalQuestions)
    End Sub

    Public Sub SendTestDescriptionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTestStartMode As LorvoniaHID.HIDDevice.TestStartMode, ByVal Description() As Byte)
        If Not oHIDDevices Is Nothing Then
            Me.oHIDDevices.oHID.SendTestDescriptionResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTestStartMode, Description)
        End If

        If Not oRIDevice Is Nothing Then Me.oRIDevice.SendTestDescriptionResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTestStartMode, Description)
    End Sub

    Public Sub SendTestInfoResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As LorvoniaHID.HIDDevice.StudentIDMode, ByVal iResultsMode As LorvoniaHID.HIDDevice.ResultsMode, ByVal iUserIDInput As LorvoniaHID.HIDDevice.UserIDInput, ByVal iVersionInput As LorvoniaHID.HIDDevice.VersionInput, ByVal bNameVerify As Boolean, ByVal bTimed As Boolean, ByVal bWipe As Boolean, ByVal iTotalSeconds As Integer, ByVal iTestStartMode As LorvoniaHID.HIDDevice.TestStartMode, ByVal TotalQuestions As Integer)
        If Not oHIDDevices Is Nothing Then
            Me.oHIDDevices.oHID.SendTestInfoResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, iTestStartMode, TotalQuestions)
        End If

        If Not oRIDevice Is Nothing Then Me.oRIDevice.SendTestInfoResponse(DeviceID, bVersionPrompt, bHighStakes, iStudentIDMode, iResultsMode, iUserIDInput, iVersionInput, bNameVerify, bTimed, bWipe, iTotalSeconds, iTestStartMode, TotalQuestions)
    End Sub

    Public Sub SendTestBlock(ByVal DeviceID As String, ByVal iBlock As Integer, ByVal Data() As Byte)
        If Not oHIDDevices Is Nothing Then
            Me.oHIDDevices.oHID.SendTestBlock(DeviceID, iBlock, Data)
        End If

        If Not oRIDevice Is Nothing Then Me.oRIDevice.SendTestBlock(DeviceID, iBlock, Data)
    End Sub

    Public Sub SendTestResults(ByVal DeviceID As String, ByVal sLine1() As Byte, ByVal sLine2() As Byte)
        If Not oHIDDevices Is Nothing Then
            Me.oHIDDevices.oHID.SendTestResults(DeviceID, sLine1, sLine2)
        End If

        If Not oRIDevice Is Nothing Then Me.oRIDevice.SendTestResults(DeviceID, sLine1, sLine2)
    End Sub
#End Region
#Region "IPollingObject"
    Public Sub SetPollingObject(ByVal PollingObject As iTTPollingObject)
        ' Assigning through the WithEvents field wires the polling object's StartPolling and
        ' EndPolling handlers. Passing Nothing unhooks them and returns response delivery to the
        ' events.
        Me.oPollingObject = PollingObject
    End Sub

    Private Sub oPollingObject_EndPolling() Handles oPollingObject.EndPolling
        ' An external end always clears the display.
        EndPolling(True)
    End Sub

    Private Sub oPollingObject_StartPolling() Handles oPollingObject.StartPolling
        ' Builds a single-response question in a throwaway manual session with fixed Verdana 12
        ' fonts, using the polling object's title, bullet style and answers, then polls it like
        ' any other question; StartPolling ends any poll already open.
        Dim oSession As TTSession = New TTSession(TTSessionType.Manual)
        oSession.Template.AnswerFont = "Verdana"
        oSession.Template.AnswerFontSize = 12
        oSession.Template.QuestionFont = "Verdana"
        oSession.Template.QuestionFontSize = 12

        Dim oQuestion As MultiChoiceQuestion = New MultiChoiceQuestion(oSession)
        oQuestion.ResponseLimit = 1
        oQuestion.Text = oPollingObject.Title
        oQuestion.BulletStyle = oPollingObject.BulletStyle()

        For X As Integer = 0 To oPollingObject.AnswerCount - 1
            oQuestion.AddAnswer(oPollingObject.Answer(X))
        Next

        StartPolling(oQuestion)
    End Sub
#End Region
#Region "NXT Translators"

    Public Function BuildString(ByVal bData() As Byte, ByVal oMap() As Char, ByVal iStart As Integer, ByVal iLength As Integer) As String
        ' The translators only delegate to DeviceLanguage, which holds the character maps built in
        ' the constructor.
        Return DeviceLanguage.BuildString(bData, oMap, iStart, iLength)
    End Function

    Public Function BuildStringDown(ByVal sData As String, ByVal oLookup As SortedList(Of Char, Byte)) As Byte()
        Return DeviceLanguage.BuildStringDown(sData, oLookup)
    End Function


    ' used by RIDevices
    Public Function GetNXTMap(ByVal DeviceID As String) As Char()
        Return DeviceLanguage.GetNXTMap(DeviceID)
    End Function

    ' used by RIDevices
    Public Function GetLanguageLookup(ByVal DeviceID As String) As SortedList(Of Char, Byte)
        Return DeviceLanguage.GetLookup(DeviceID)
    End Function

    Public Sub SetLanguage(ByVal DeviceID As String, ByVal Language As String)
        ' Adds or replaces the language stored for the device id.
        If DeviceLanguage.oDeviceLanguage.ContainsKey(DeviceID) Then
            DeviceLanguage.oDeviceLanguage(DeviceID) = Language
        Else
            DeviceLanguage.oDeviceLanguage.Add(DeviceID, Language)
        End If
    End Sub
#End Region

#Region "  Accessor Functions      "

    ''' <summary>
    ''' Test events from HID and RIDevices are forwarded unchanged through the same Call methods.
    ''' </summary>
    Private Sub oHIDDevices_TestData(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Control As String, ByVal Data() As String) Handles oHIDDevices.TestData
        CallNewTestData(ReceiverID, DeviceID, Control, Data)
    End Sub

    Private Sub oHIDDevices_TestBlock(ByVal e As NXTTestResponseEventArgs) Handles oHIDDevices.TestBlock, oRIDevice.TestBlock
        CallNewTestBlock(e)
    End Sub

    Private Sub oHIDDevices_TestMessage(ByVal e As NXTTestResponseEventArgs) Handles oHIDDevices.TestMessage, oRIDevice.TestMessage
        CallNewTestMessage(e)
    End Sub

    Private Sub oHIDDevices_TestResponse(ByVal e As NXTTestResponseEventArgs) Handles oHIDDevices.TestResponse, oRIDevice.TestResponse
        CallNewTestResponse(e)
    End Sub

    Private Sub oHIDDevices_TestSend(ByVal e As NXTTestResponseEventArgs) Handles oHIDDevices.TestSend, oRIDevice.TestSend
        CallNewTestSend(e)
    End Sub

    Private Sub oRIDevice_TestData(ByVal ReceiverID As String, ByVal DeviceID As String, ByVal Control As String, ByVal Data() As String) Handles oRIDevice.TestData
        CallNewTestData(ReceiverID, DeviceID, Control, Data)
    End Sub

	Public ReadOnly Property HasResponseSource() As Boolean
        Get
            ' True as soon as any source is available, checked in this order: RIDevices receivers,
            ' HID receivers, a connected ResponseWare server, a pulse receiver, and an enabled
            ' remote poll server with clients.
            If Not Me.oRIDevice Is Nothing AndAlso Me.oRIDevice.ReceiverCount > 0 Then
                Return True
            ElseIf Not Me.oHIDDevices Is Nothing AndAlso Me.oHIDDevices.ReceiverCount > 0 Then
                Return True
            ElseIf Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
                Return True
            ElseIf Not Me.pulseReceiver Is Nothing Then
                Return True
            ElseIf ValreNia.RemotePollServer.IsEnabled AndAlso ValreNia.RemotePollServer.Clients.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HasSelfPacedSource() As Boolean
        Get
            ' Remote poll does not count for self-paced work, and a pulse receiver counts only
            ' when it supports self-paced mode.
            If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
                Return True
            ElseIf Me.HasSelfPacedPulseReceiver Then
                Return True
            ElseIf Not Me.oRIDevice Is Nothing AndAlso Me.oRIDevice.ReceiverCount > 0 Then
                Return True
            ElseIf Not Me.oHIDDevices Is Nothing AndAlso Me.oHIDDevices.ReceiverCount > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property ResponseWareServerURL() As String
        Get
            Return _responseWareServer.Url
        End Get
    End Property

    ''' <summary>
    ''' Builds the connection summary from RF channel info, the pulse join code, the ResponseWare
    ''' session id and, outside self-paced mode, the remote poll client count. Parts are joined with
    ''' a newline, or with "; " for self-paced. Example: one RF receiver plus a ResponseWare session
    ''' gives the ChannelX text, the connector, then the SessionX text.
    ''' </summary>
    Private Function InternalConnectionInfo(ByVal selfPaced As Boolean) As String
        Dim connector As String
        If selfPaced Then
            connector = "; "
        Else
            connector = vbNewLine
        End If

        Dim channelInfo As String = Nothing
        If Not HasResponseSource() Then
            ' Returns early when no source exists at all.
            Return My.Resources.Localization.NoResponseSource

        Else

            ' add channel info
            If (oChannelManager.RFReceivers.Count = 1) Then
                ' One RF receiver shows its channel; several show all active channels joined with
                ' commas.
                channelInfo = Common.DisplayString(My.Resources.Localization.ChannelX, oChannelManager.RFReceivers(0).Channel)

            ElseIf (oChannelManager.RFReceivers.Count > 1) Then
                channelInfo = Common.DisplayString(My.Resources.Localization.ChannelsX, _
                                                    Join(oChannelManager.ActiveChannels, ", "))
            End If

            ' AndAlso binds tighter than OrElse, so this reads as (selfPaced and a self-paced
            ' pulse receiver) or (not selfPaced and any pulse receiver).
            If (selfPaced AndAlso HasSelfPacedPulseReceiver OrElse Not selfPaced AndAlso HasPresentationPulseReceiver) Then
                ' only include if there is a pulse reciever connectioned
                If String.IsNullOrEmpty(channelInfo) Then
                    channelInfo = Common.DisplayString(My.Resources.Localization.PulseChannel, PulseJoinCode)
                Else
                    channelInfo = channelInfo & connector & Common.DisplayString(My.Resources.Localization.PulseChannel, PulseJoinCode)
                End If
            End If

            If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
                ' only include if there is an rww connection
                If String.IsNullOrEmpty(channelInfo) Then
                    channelInfo = Common.DisplayString(My.Resources.Localization.SessionX, _responseWareServer.SessionId)
                Else
                    channelInfo = channelInfo & connector & Common.DisplayString(My.Resources.Localization.SessionX, _responseWareServer.SessionId)
                End If
            End If

            If Not selfPaced AndAlso ValreNia.RemotePollServer.IsEnabled AndAlso ValreNia.RemotePollServer.Clients.Count > 0 Then
                If String.IsNullOrEmpty(channelInfo) Then
                    channelInfo = Common.DisplayString(My.Resources.Localization.RemotePollConnectionsX, ValreNia.RemotePollServer.Clients.Count)
                Else
                    channelInfo = channelInfo & connector & Common.DisplayString(My.Resources.Localization.RemotePollConnectionsX, ValreNia.RemotePollServer.Clients.Count)
                End If
            End If

            ' add receiver style (since keypad can be dual language in Canada...
            If String.IsNullOrEmpty(channelInfo) Then
                ' When sources exist but none produced text, IR-only receivers are reported;
                ' otherwise no response source is reported.
                If oChannelManager.IRReceivers.Count > 0 Then
                    channelInfo = My.Resources.Localization.IROnly
                Else
                    channelInfo = My.Resources.Localization.NoResponseSource
                End If
            End If

            Return channelInfo

        End If
    End Function


    Public ReadOnly Property ConnectionInfo() As String
        Get

            Return InternalConnectionInfo(False)
        End Get
    End Property

    Public ReadOnly Property SelfPacedConnectionInfo() As String
        Get

            Return InternalConnectionInfo(True)
        End Get
    End Property

    Public ReadOnly Property RWWTotalConnections() As Integer
        Get
            Return _responseWareServer.ActiveParticipants.Count
        End Get
    End Property

#End Region

#Region "Responseware Self Paced "

    Public Function InitializeResponseWareSelfPaced() As ResponseWareSelfPaced
        Repository.TTLog.LogTrace(Repository.TTLog.LogEventType.Startup)

        ' Binds the shared server to this instance's sync object and returns it through the
        ' self-paced type; it is the same object this class uses for live polling.
        _responseWareServer.SyncObject = Me.oSyncObject

        Return _responseWareServer
    End Function

#End Region

#Region "Presentation Mode Support"
    ' Entered Presentation Mode means display results
    ' Just inializes the connection with the RWW Server

    Public ReadOnly Property HasResponseWare() As Boolean
        Get
            If Not _responseWareServer Is Nothing AndAlso _responseWareServer.IsConnected Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub EnteringPresentationApp()

        ' Clearing the sent marks makes pulse user data be raised again with each device's next
        ' response.
        _sentPulseUserData.Clear()
        _responseWareServer.EnteredPresentationMode(Nothing)

    End Sub

    Public Sub LeavingPresentationApp()
        _responseWareServer.EnteredWaitingState(Nothing)
    End Sub

    Private Sub ResponseWareServerSessionStarted() Handles _responseWareServer.SessionStarted
        ' When a session starts during a poll, it is sent the current question again; no hot-spot
        ' image is passed here.
        ChannelManager.RaiseEventDevicesChanged()
        If IsPolling AndAlso CurrentQuestion IsNot Nothing Then

            StartRWWPolling(CurrentQuestion, CurrentQuestionHTML)
        End If
    End Sub

    Private Sub ResponseWareServerSessionEnded() Handles _responseWareServer.SessionEnded
        ChannelManager.RaiseEventDevicesChanged()
    End Sub

#End Region

#Region "Simulation"

    Private WithEvents simulationWorker As BackgroundWorker
    Private simulationFile As String
    Public Sub WatchSimulationFile(filename As String)
        ' Replays a ResponseWare message log: each line of the file is handed to the server as if
        ' it had been received, and the worker keeps waiting for new lines, so the file can keep
        ' growing.
        simulationFile = filename
        simulationWorker = New BackgroundWorker()
        simulationWorker.RunWorkerAsync()
    End Sub

    Private Sub simulationWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles simulationWorker.DoWork
        ' Runs on a BackgroundWorker thread and never returns once the file is open; a missing
        ' file ends the worker at once. FileShare.ReadWrite lets another process keep writing, and
        ' at end of stream the loop sleeps 10 ms before checking again.
        If File.Exists(simulationFile) Then
            Dim fs As New FileStream(simulationFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim sr As New StreamReader(fs)

            While True
                If Not sr.EndOfStream Then
                    Dim line As String = sr.ReadLine()
                    _responseWareServer.ReceiveMessage(line)
                Else
                    Thread.Sleep(10)
                End If
            End While
        End If
    End Sub
#End Region

#Region "Remote Poll Support "

    Public Sub ShowRemotePollMonitor()
        ' Delegates to the remote poll library's monitor window.
        ValreNia.MonitorWindow.DisplayMonitor()

    End Sub
#End Region

End Class

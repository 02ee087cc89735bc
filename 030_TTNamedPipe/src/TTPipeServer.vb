''' <summary>The main program's end of the pipe to the slide-show add-in: one client at a time,
''' events raised on the thread of the form given to New.</summary>
Public Class TTPipeServer

    ''' <summary>The add-in's TTPipeClient is given this prefix; both add the user name.</summary>
    Friend Const PipePrefix As String = "TPPipe_"

    Public Event ClientConnected()
    Public Event LostClient()
    ''' <summary>The add-in's waiting window is in front (it sends keep-alives) and wants ours.</summary>
    Public Event Focus()
    Public Event ReceivedMessage(ByVal MsgID As ClientMessages, ByVal oMsg As TTMessage)

    Private ReadOnly _sync As ISynchronizeInvoke
    Private ReadOnly _replies As New PipeReplies(&H40000000)
    Private ReadOnly _pipe As NamedPipeServerStream
    Private _connected As Boolean

    Public Sub New(ByVal oSync As ISynchronizeInvoke)
        _sync = oSync
        Try
            _pipe = New NamedPipeServerStream(PipePrefix & Environment.UserName, PipeDirection.InOut, 1,
                                              PipeTransmissionMode.Byte, PipeOptions.Asynchronous)
        Catch ex As IOException
            ' Another instance of the program already serves the add-in.
            Return
        End Try
        Dim oThread As New Thread(AddressOf Listen) With {.IsBackground = True}
        oThread.Start()
    End Sub

    Public ReadOnly Property IsDisabled As Boolean
        Get
            Return _pipe Is Nothing
        End Get
    End Property

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return _connected
        End Get
    End Property

    ''' <summary>Serves one client after another: reads its messages until it goes away.</summary>
    Private Sub Listen()
        Do
            Try
                _pipe.WaitForConnection()
                _connected = True
                Post(Sub() RaiseEvent ClientConnected())
                Dim r As New BinaryReader(_pipe)
                Do
                    Dispatch(TTMessage.Read(r))
                Loop
            Catch ex As Exception
                ' The client closed its end, or Disconnect closed ours.
            End Try
            Dim bWasConnected As Boolean = _connected
            _connected = False
            Try
                _pipe.Disconnect()
            Catch ex As Exception
            End Try
            If bWasConnected Then Post(Sub() RaiseEvent LostClient())
        Loop
    End Sub

    Private Sub Dispatch(ByVal oMsg As TTMessage)
        If _replies.Accept(oMsg) Then Return
        If oMsg.Kind = ClientMessages.X_KEEP_ALIVE_MESSAGE Then
            Post(Sub() RaiseEvent Focus())
        Else
            Post(Sub() RaiseEvent ReceivedMessage(CType(oMsg.Kind, ClientMessages), oMsg))
        End If
    End Sub

    Private Sub Post(ByVal oEvent As Action)
        Try
            _sync.BeginInvoke(oEvent, Nothing)
        Catch ex As Exception
            ' The form is gone: the program is closing.
        End Try
    End Sub

    Public Function CreateMessage(ByVal MsgID As ServerMessages, Optional ByVal ID As Integer = 0) As TTMessage
        Return New TTMessage(MsgID, ID)
    End Function

    Public Sub SendMessage(ByVal oMsg As TTMessage)
        If Not _connected Then Return
        Try
            oMsg.Write(_pipe)
        Catch ex As Exception
            ' The client has gone; Listen reports it.
        End Try
    End Sub

    ''' <summary>Sends the message as a request and returns the add-in's reply, or Nothing after the timeout.</summary>
    Public Function WaitForResponse(ByVal oMsg As TTMessage, ByVal iTimeout As Integer) As TTMessage
        oMsg.ID = _replies.NewID()
        SendMessage(oMsg)
        Return _replies.Wait(oMsg.ID, iTimeout)
    End Function

    ''' <summary>Drops the current client; the server then waits for the next one.</summary>
    Public Sub Disconnect()
        Try
            If _connected Then _pipe.Disconnect()
        Catch ex As InvalidOperationException
            ' Listen has already let the client go.
        End Try
    End Sub
End Class

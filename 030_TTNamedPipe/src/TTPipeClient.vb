''' <summary>The add-in's end of the pipe to the main program; events are raised on the thread of
''' the sync object given to New.</summary>
Public Class TTPipeClient

    Public Event ServerConnected()
    Public Event ReceivedMessage(ByVal MsgID As ServerMessages, ByVal oMsg As TTMessage)

    Private ReadOnly _sync As ISynchronizeInvoke
    Private ReadOnly _name As String
    Private ReadOnly _replies As New PipeReplies(0)
    Private ReadOnly _reached As New ManualResetEvent(False)
    Private _pipe As NamedPipeClientStream
    Private _connected As Boolean
    Private _closed As Boolean

    ''' <summary>sName is the pipe's prefix; the user name completes it, as the server does.</summary>
    Public Sub New(ByVal oSync As ISynchronizeInvoke, ByVal sName As String)
        _sync = oSync
        _name = sName & Environment.UserName
        Dim oThread As New Thread(AddressOf Run) With {.IsBackground = True}
        oThread.Start()
    End Sub

    ''' <summary>True once the main program's pipe has been reached, waiting up to a second for it.</summary>
    Public ReadOnly Property PipeExists As Boolean
        Get
            _reached.WaitOne(1000)
            Return _connected
        End Get
    End Property

    Public ReadOnly Property IsConnected As Boolean
        Get
            Return _connected
        End Get
    End Property

    ''' <summary>Keeps trying until the main program's pipe is up, then reads its messages until it goes away.</summary>
    Private Sub Run()
        Do Until _closed OrElse _pipe IsNot Nothing
            Dim oPipe As New NamedPipeClientStream(".", _name, PipeDirection.InOut, PipeOptions.Asynchronous)
            Try
                oPipe.Connect(250)
                _pipe = oPipe
            Catch ex As Exception
                oPipe.Dispose()
            End Try
        Loop
        If _closed Then
            ' Disconnect may have come between Connect and taking the pipe: the server must still see it go.
            If _pipe IsNot Nothing Then _pipe.Dispose()
            Return
        End If
        _connected = True
        _reached.Set()
        Try
            Dim r As New BinaryReader(_pipe)
            Do
                Dispatch(TTMessage.Read(r))
            Loop
        Catch ex As Exception
            ' The server closed its end, or Disconnect closed ours.
        End Try
        _connected = False
    End Sub

    Private Sub Dispatch(ByVal oMsg As TTMessage)
        If _replies.Accept(oMsg) Then Return
        Dim oEvent As Action
        If oMsg.Kind = ServerMessages.ServerConnected Then
            oEvent = Sub() RaiseEvent ServerConnected()
        Else
            oEvent = Sub() RaiseEvent ReceivedMessage(CType(oMsg.Kind, ServerMessages), oMsg)
        End If
        _sync.BeginInvoke(oEvent, Nothing)
    End Sub

    Public Function CreateMessage(ByVal MsgID As ClientMessages) As TTMessage
        Return New TTMessage(MsgID, 0)
    End Function

    ''' <summary>An ID whose reply HasResult and GetResponse will find.</summary>
    Public Function CreateMessageID() As Integer
        Return _replies.NewID()
    End Function

    Public Sub SendMessage(ByVal oMsg As TTMessage)
        If Not _connected Then Return
        Try
            oMsg.Write(_pipe)
        Catch ex As Exception
            ' The server has gone; Run reports it.
        End Try
    End Sub

    ''' <summary>Sends the message as a request and returns the reply, or Nothing after the timeout.</summary>
    Public Function GetData(ByVal oMsg As TTMessage, ByVal iTimeout As Integer) As TTMessage
        oMsg.ID = _replies.NewID()
        SendMessage(oMsg)
        Return _replies.Wait(oMsg.ID, iTimeout)
    End Function

    Public Function HasResult(ByVal ID As Integer) As Boolean
        Return _replies.Has(ID)
    End Function

    Public Function GetResponse(ByVal ID As Integer) As TTMessage
        Return _replies.Take(ID)
    End Function

    Public Sub Disconnect()
        _closed = True
        If _pipe IsNot Nothing Then _pipe.Dispose()
    End Sub
End Class

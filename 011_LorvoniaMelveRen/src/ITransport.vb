Imports System.Net

''' <summary>
''' Interface used by ResponseWareServer to communicate with remote server
''' </summary>
''' <remarks></remarks>
Friend Interface ITransport


    ''' <summary>
    ''' Event called when the transport receives a message from the remote server
    ''' </summary>
    Event ReceivedMessage(ByVal data As String)

    ''' <summary>
    ''' Event called when the transport gets disconnnected.  Make sure not to wait for this event when invoking CloseConnection
    ''' </summary>
    Event ConnectionDisruption(ByVal sender As ITransport)

    ''' <summary>
    ''' Event triggered when the transport receives a message that it does not understand.
    ''' </summary>
    Event ParsingError(ByVal message As String, ByVal data As String)
    ''' <summary>
    ''' True if the transport is connected to the remote server, false if not.  Some transports could potentially return false when they are technically able to send data (specifically the ones that require polling for data).
    ''' </summary>
    ReadOnly Property IsConnected As Boolean

    ''' <summary>
    ''' The time at which the last message was received
    ''' </summary>
    ReadOnly Property LastMessage As DateTime

    ''' <summary>
    ''' Name of the transport protocol
    ''' </summary>
    ReadOnly Property Name As String

    ''' <summary>
    ''' Opens a new connection and waits to see if the startup is successful.  Should retry on failure.  Returns true if initial connection is successful, false if there was an error
    ''' </summary>
    ''' <param name="url">Url to connect to (ResponseWareServer will remove the ws:// when using websockets</param>
    ''' <returns></returns>
    Function OpenConnection(url As Uri, cookies As List(Of Cookie)) As Boolean

    ''' <summary>
    ''' Closes the current connection
    ''' </summary>
    ''' <remarks></remarks>
    Sub CloseConnection()

    ''' <summary>
    ''' Permanently stop all work on the socket.  Called when other threads may have hung processes (like other socket initiations) and CloseConnection() would be ineffective.  Will not be running on background thread and should not attempt to communicate with server.
    ''' </summary>
    ''' <remarks></remarks>
    Sub Abort()

    ''' <summary>
    ''' Checks the server to see if the connection is still open.  Should not throw any errors.  Returns true if this is the case.
    ''' </summary>
    ''' <returns>True if the server is still connected.</returns>
    Function TestConnection() As Boolean

    ''' <summary>
    ''' Sends message to the server
    ''' </summary>
    ''' <param name="data">Text to send</param>
    ''' <remarks></remarks>
    Sub SendMessage(data As String)

    ''' <summary>
    ''' Releases all resources used by the transport.
    ''' </summary>
    ''' <remarks></remarks>
    Sub Dispose()
End Interface

/*
 * Handles one TCP connection from a remote poll peer. Start registers the connection in
 * connectedClients and launches a BackgroundWorker running ClientListen. ClientListen loops over
 * four steps: read pending bytes, cut them into STX…ETX frames, handle each frame by type, then
 * send queued output. It also sends keep-alives and drops the link when acks or input stop
 * arriving. A CONNECTION_REQUEST supplies the peer's id, and the connection then moves into the
 * static activeClients list keyed by that id. Both static lists are guarded by locking
 * activeClients, and UI notifications are posted through RemotePollServer.dispatcher when it is
 * set.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Net.Sockets;
using System.Net;
using System.ComponentModel;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using ValreNia.Messages;

namespace ValreNia
{
    public class RemotePollClient : RemotePollServer.RPClientInfo
    {
        public string Id { get { return id; } }
        public string Name { get { return name; } }
        public RemotePollServer.RPClientStatus Status { get { return status; } }

        /// <summary>
        /// Is the client currently connected
        /// </summary>
        public bool IsConnected
        {
            get
            {
                return Status == RemotePollServer.RPClientStatus.CONNECTED;
            }
        }


        public string StatusText
        {
            get
            {
                // LOST shows the same text as DISCONNECTED, and any status not listed falls back
                // to Unknown.
                string result = Translations.Unknown;
                switch (status)
                {
                    case RemotePollServer.RPClientStatus.CONNECTED: result = Translations.Connected; break;
                    case RemotePollServer.RPClientStatus.CONNECTING: result = Translations.Connecting; break;
                    case RemotePollServer.RPClientStatus.DISCONNECTED: result = Translations.Disconnected; break;
                    case RemotePollServer.RPClientStatus.DISCONNECTING: result = Translations.Disconnecting; break;
                    case RemotePollServer.RPClientStatus.LOST: result = Translations.Disconnected; break;
                }
                return result;
            }
        }

        /// <summary>
        /// Not yet implemented
        /// </summary>
        public RemotePollServer.RPClientHealth Health
        {
            get { throw new NotImplementedException(); }
        }

        /// <summary>
        /// Not yet implemented
        /// </summary>
        public int DeviceCount
        {
            get { throw new NotImplementedException(); }
        }

        public long ResponseCount { get { return responseCount; } }

        public long QueueCount { get { return queueCount; } }

        public string Description
        {
            get
            {
                // Falls back to the remote IP address of the socket and caches it, so later reads
                // skip the socket.
                if (!string.IsNullOrEmpty(description))
                {
                    return description;
                }
                IPEndPoint ipe = (IPEndPoint)client.Client.RemoteEndPoint;
                description = ipe.Address.ToString();
                return description;
            }
        }

        RemotePollServer.RPClientStatus status = RemotePollServer.RPClientStatus.CONNECTING;

        TcpClient client;
        System.Net.Sockets.NetworkStream stream;
        BackgroundWorker worker;

        DateTime lastOutput = DateTime.Now;
        DateTime lastInput = DateTime.Now;

        /// <summary>
        /// RemotePollServer sets this to false when it broadcasts a poll, and a QUEUE_CLEAR data
        /// message sets it back to true; HaveResponsesCleared waits on it.
        /// </summary>
        internal bool receivedQueueClear = true;

        string id = string.Empty;
        string name = string.Empty;
        string description = string.Empty;

        static ControlMessageJSONConverter _controlJSONConverter = new ControlMessageJSONConverter();
        static DataMessageJSONConverter _dataJSONConverter = new DataMessageJSONConverter();

        /// <summary>
        /// Outgoing non-ACK packets keyed by packet id, kept until the matching ACK arrives; they
        /// feed the response-time average and the ack timeout check in ClientListen.
        /// </summary>
        SortedList<int, TCPWrapperMessage> awaitingResponse = new SortedList<int, TCPWrapperMessage>();
        /// <summary>
        /// Pieces of a frame that spans more than one read; bufferSize holds their total length.
        /// </summary>
        Queue<byte[]> buffer = new Queue<byte[]>();
        double averageResponseTime = 0;
        int packetCount = 0;
        long responseCount = 0;
        long queueCount = 0;

        private static int packetId = 0;
        /// <summary>
        /// Shared counter across all clients that counts up and wraps: after 30000 the next call
        /// returns 30001, and the call after that returns 1. Results therefore stay in 1..30001.
        /// </summary>
        public static int GetPacketId()
        {
            if (packetId > 30000)
            {
                packetId = 1;
            }
            else
            {
                packetId++;
            }
            return packetId;
        }

        internal Queue<TCPWrapperMessage> messages = new Queue<TCPWrapperMessage>();
        internal Queue<RPMessage> output = new Queue<RPMessage>();
        int bufferSize = 0;
        internal const byte STX = 2;
        internal const byte ETX = 3;
        internal const byte NUL = 0;
        internal const byte ENQ = 5;
        internal const byte ACK = 6;

        /// <summary>
        /// Milliseconds; used both as the idle time before a keep-alive is sent and as the longest
        /// wait for an ACK.
        /// </summary>
        internal const long KEEPALIVE_DELAY = 2000;

        /// <summary>
        /// Connections that have not yet identified themselves; a CONNECTION_REQUEST moves them
        /// into activeClients.
        /// </summary>
        internal static List<RemotePollClient> connectedClients = new List<RemotePollClient>();
        internal static SortedList<string, RemotePollClient> activeClients = new SortedList<string, RemotePollClient>();
        internal static IEnumerable<RemotePollClient> Active
        {
            get
            {
                return activeClients.Values;
            }
        }

        internal RemotePollClient(TcpClient newClient)
        {
            client = newClient;
        }

        internal RemotePollClient()
        {
            id = Guid.NewGuid().ToString();
            client = null;
        }

        internal void Start()
        {
            status = RemotePollServer.RPClientStatus.CONNECTING;
            // activeClients is the one lock object for both static lists.
            lock (activeClients)
            {
                connectedClients.Add(this);
            }
            if (RemotePollServer.dispatcher != null)
            {
                // Posted rather than called, because Start runs on the listener's worker thread
                // and ClientsChanged handlers expect the dispatcher's thread.
                RemotePollServer.dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() => { RemotePollServer.HandleClientsChanged(); }));
            }
            worker = new BackgroundWorker();
            worker.DoWork += new DoWorkEventHandler(ClientListen);
            worker.RunWorkerAsync();
        }

        internal event EventHandler<RPMessage> ReceivedMessage;
        internal event EventHandler Disconnected;

        /// <summary>
        /// Only queues the message; ClientListen writes it on the worker thread on its next pass.
        /// </summary>
        internal void SendMessage(RPMessage message)
        {
            output.Enqueue(message);
        }

        public void Disconnect()
        {
            InternalDisconnect(true);
        }

        void InternalDisconnect(bool wait)
        {
            // Already disconnected clients are skipped, so repeated calls are harmless.
            if (status != RemotePollServer.RPClientStatus.DISCONNECTED)
            {
                status = RemotePollServer.RPClientStatus.DISCONNECTING;
                if (wait)
                {
                    try
                    {
                        // With wait set, sends DISCONNECT and polls every 10 ms for up to 20 ms in
                        // case the status changes; write errors are ignored so that cleanup still
                        // runs.
                        DateTime disconnectDeadline = DateTime.Now.AddMilliseconds(20.0d);
                        writeStream(stream, TCPWrapperMessage.CreateControlMessage(ControlMessage.Create("DISCONNECT")));
                        while (status == RemotePollServer.RPClientStatus.DISCONNECTING && DateTime.Now < disconnectDeadline)
                        {
                            System.Threading.Thread.Sleep(10);
                        }
                    }
                    catch (Exception) { }
                }

                lock (activeClients)
                {
                    if (activeClients.ContainsKey(id))
                    {
                        // Removes the entry only if it is this object, so a newer connection that
                        // took over the same id stays registered.
                        if (activeClients[id] == this)
                        {
                            activeClients.Remove(id);
                        }
                    }
                    if (connectedClients.Contains(this))
                    {
                        connectedClients.Remove(this);
                    }
                }
                if (RemotePollServer.dispatcher != null)
                {
                    RemotePollServer.dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() => { RemotePollServer.HandleClientsChanged(); }));
                }
                // Setting DISCONNECTED ends the ClientListen loop, which tests for CONNECTING or
                // CONNECTED.
                status = RemotePollServer.RPClientStatus.DISCONNECTED;
            }

        }

        private void PostDisconnect()
        {

        }




        void writeStream(System.IO.Stream stream, TCPWrapperMessage message)
        {
            byte[] msg = message.GetBytes();
            // Before ClientListen has fetched the stream, messages are silently not written.
            if (stream != null)
            {
                stream.Write(msg, 0, msg.Length);
            }
        }

        /// <summary>
        /// Frames run from STX to ETX inclusive and may be split across reads. Example: a read of
        /// STX a b saves those 3 bytes to buffer; a next read of c ETX hits ETX at i=1, sizes the
        /// frame as 3+1-0+1=5, copies the saved 3 bytes and then data[0..1], giving STX a b c ETX.
        /// </summary>
        internal void ProcessInputBytes(int bytesRead, byte[] data)
        {
            int i = 0;
            int messageStart = 0;
            int messageEnd = -1;
            for (; i < bytesRead; i++)
            {
                lastInput = DateTime.Now;
                // check for control characters
                switch (data[i])
                {
                    case STX:
                        // A new STX drops any bytes saved from an earlier, unfinished frame.
                        buffer.Clear();
                        if (bufferSize != 0)
                        {
                            bufferSize = 0;
                        }
                        messageStart = i;
                        break;
                    case ETX:
                        messageEnd = i;
                        break;
                }

                // process any complete messages
                if (messageEnd > -1)
                {
                    byte[] completeMessage = new byte[bufferSize + messageEnd - messageStart + 1];
                    int bufferPosition = 0;

                    // handle the pre
                    while (buffer.Count > 0)
                    {
                        byte[] bufferPiece = buffer.Dequeue();
                        Array.Copy(bufferPiece, 0, completeMessage, bufferPosition, bufferPiece.Length);
                        bufferPosition += bufferPiece.Length;
                    }

                    // handle the rest
                    Array.Copy(data, messageStart, completeMessage, bufferPosition, messageEnd - messageStart + 1);


                    TCPWrapperMessage msg = TCPWrapperMessage.Load(completeMessage);
                    // Frames that TCPWrapperMessage.Load cannot parse are dropped without a reply.
                    if (msg != null)
                    {
                        HandleMessage(msg);
                    }
                    // and reset
                    messageEnd = -1;  //Essential
                    bufferSize = 0;
                }
            }

            // save the partial message to the buffer
            if (messageStart > messageEnd)
            {
                byte[] partialMessage = new byte[bytesRead - messageStart];
                Array.Copy(data, messageStart, partialMessage, 0, bytesRead - messageStart);
                buffer.Enqueue(partialMessage);
                bufferSize += partialMessage.Length;
            }
            return;
        }

        internal void readStream(System.Net.Sockets.NetworkStream stream)
        {
            byte[] buffer = new byte[8192];
            int bytesRead = 0;

            // Reads only while data is pending, so the call returns without blocking and the loop
            // can go on to send output.
            while (stream.DataAvailable && (bytesRead = stream.Read(buffer, 0, buffer.Length)) != 0)
            {
                ProcessInputBytes(bytesRead, buffer);
            }
        }

        internal void HandleMessage(TCPWrapperMessage message)
        {
            // NUL marks a data message, which is always ACKed after it is handled.
            if (message.messageType == NUL)
            {
                // With a UI dispatcher, data is decoded here and passed to RemotePollServer on the
                // dispatcher thread. Without one, it is queued in messages for ClientListen to
                // raise as ReceivedMessage.
                if (RemotePollServer.dispatcher != null)
                {
                    RPMessage newMessage = JsonConvert.DeserializeObject<RPMessage>(message.message, _dataJSONConverter);
                    if (newMessage.type == "QUEUE_CLEAR")
                    {
                        // Set directly on this worker thread, so HaveResponsesCleared sees it
                        // while the UI thread waits.
                        receivedQueueClear = true;
                    }
                    else
                    {
                        RemotePollServer.dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Normal, new Action(() => { RemotePollServer.HandleMessage(newMessage); }));
                    }
                }
                else
                {
                    messages.Enqueue(message);
                }
                writeStream(stream, TCPWrapperMessage.CreateAckMessage(message.packetId));
            }
            else if (message.messageType == ACK)
            {
                if (awaitingResponse.ContainsKey(message.packetId))
                {
                    // Swaps in the stored sent message so that its sentTime gives the round trip.
                    message = awaitingResponse[message.packetId];
                    awaitingResponse.Remove(message.packetId);
                    packetCount++;
                    int divideBy = packetCount < 5 ? packetCount : 5;
                    // Running average over at most the last 5 samples: with an average of 100 ms
                    // and a new 200 ms sample after the fifth ack, the result is (100*4+200)/5 =
                    // 120.
                    averageResponseTime = (averageResponseTime * (divideBy - 1) + (DateTime.Now - message.sentTime).TotalMilliseconds) / divideBy;
                }
            }
            else if (message.messageType == ENQ)
            {
                HandleCommandMessage(message);
                writeStream(stream, TCPWrapperMessage.CreateAckMessage(message.packetId));
            }
        }

        internal void HandleCommandMessage(TCPWrapperMessage message)
        {
            ControlMessage controlMessage = JsonConvert.DeserializeObject<ControlMessage>(message.message, _controlJSONConverter);
            string messageType = controlMessage.messageType;
            switch (messageType)
            {
                case "CONNECTION_REQUEST":
                    {
                        // Accepts first, then adopts the name, id and description the peer sent.
                        writeStream(stream, TCPWrapperMessage.CreateControlMessage(ControlMessage.Create("CONNECTION_ACCEPTED")));
                        ControlMessage.ConnectionRequest request = (ControlMessage.ConnectionRequest)controlMessage;
                        name = request.appName;
                        id = request.appId;
                        description = request.description;
                        status = RemotePollServer.RPClientStatus.CONNECTED;
                        lock (activeClients)
                        {
                            if (activeClients.ContainsKey(id))
                            {
                                if (activeClients[id] != this)
                                {
                                    // An older connection with the same id is disconnected. Its
                                    // own cleanup removes its entry, and the check below removes
                                    // any entry that is left.
                                    activeClients[id].Disconnect();
                                }
                            }
                            if (activeClients.ContainsKey(id))
                            {
                                activeClients.Remove(id);
                            }
                            activeClients.Add(id, this);
                            if (connectedClients.Contains(this))
                            {
                                connectedClients.Remove(this);
                            }
                        }
                        // Replays the last broadcast state so that a peer joining late sees the
                        // current screen.
                        SendMessage(RemotePollServer.currentState);
                    }
                    break;
                case "STATUS":
                    ControlMessage.Status statusRequest = (ControlMessage.Status)controlMessage;
                    // Peer-reported counters, exposed through ResponseCount and QueueCount.
                    responseCount = statusRequest.responseCount;
                    queueCount = statusRequest.queueCount;
                    writeStream(stream, TCPWrapperMessage.CreateAckMessage(message.packetId));
                    break;
                case "KEEP_ALIVE":
                    writeStream(stream, TCPWrapperMessage.CreateAckMessage(message.packetId));
                    return;
            }
        }

        private void ClientListen(object sender, DoWorkEventArgs args)
        {
            // Each pass reads, handles queued input, sends output, checks timeouts and then sleeps
            // 20 ms.
            stream = client.GetStream();
            while (status == RemotePollServer.RPClientStatus.CONNECTING || status == RemotePollServer.RPClientStatus.CONNECTED)
            {
                try
                {
                    readStream(stream);

                    // we have read, let's handle any messages
                    while (messages.Count > 0)
                    {
                        TCPWrapperMessage message = messages.Dequeue();
                        if (message != null && message.messageType == NUL)
                        {
                            ReceivedMessage(this, JsonConvert.DeserializeObject<RPMessage>(message.message));
                        }
                    }
                }
                catch (Exception) { }

                // then we send any output
                try
                {
                    while (output.Count > 0)
                    {
                        TCPWrapperMessage message = TCPWrapperMessage.CreateStandardMessage(output.Dequeue());

                        if (message.messageType != ACK)
                        {
                            // Recorded before the write, so a failed write still leaves the packet
                            // timing out.
                            awaitingResponse.Add(message.packetId, message);
                        }
                        writeStream(stream, message);
                        lastOutput = DateTime.Now;
                    }

                    // we should send a keep alive message
                    if ((DateTime.Now - lastOutput).TotalMilliseconds > KEEPALIVE_DELAY)
                    {
                        writeStream(stream, TCPWrapperMessage.CreateControlMessage(ControlMessage.Create("KEEP_ALIVE")));
                        lastOutput = DateTime.Now;
                    }
                }
                catch (Exception)
                {
                    // A write failure means the socket is unusable, so disconnect without sending
                    // DISCONNECT.
                    InternalDisconnect(false);
                }

                // finally, we check our last ack and connection statuses
                if (awaitingResponse.Count > 0)
                {
                    List<TCPWrapperMessage> checkItems = new List<TCPWrapperMessage>();
                    foreach (TCPWrapperMessage message in awaitingResponse.Values)
                    {
                        if ((DateTime.Now - message.sentTime).TotalMilliseconds > KEEPALIVE_DELAY)
                        {
                            checkItems.Add(message);
                        }
                    }
                    // Any packet unacknowledged for more than KEEPALIVE_DELAY ms ends the
                    // connection.
                    if (checkItems.Count > 0)
                    {
                        InternalDisconnect(false);
                    }
                }

                // PING_TIMEOUT is compared in seconds here; LOST also ends the loop, after which
                // the status becomes DISCONNECTED.
                if (!client.Connected || (DateTime.Now - lastInput).TotalSeconds > RemotePollTCPListener.PING_TIMEOUT)
                {
                    client.Close();
                    InternalDisconnect(false);
                    status = RemotePollServer.RPClientStatus.LOST;
                }
                System.Threading.Thread.Sleep(20);
            }
            status = RemotePollServer.RPClientStatus.DISCONNECTED;
            if (Disconnected != null)
            {
                // Raised on this worker thread, not on the UI dispatcher.
                Disconnected(this, EventArgs.Empty);
            }
        }
    }
}

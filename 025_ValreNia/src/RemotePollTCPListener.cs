/*
 * Accepts TCP connections for remote polling on a background worker. Start binds a TcpListener to
 * BindAddress and Port and runs Listen. Listen wraps each accepted socket in a RemotePollClient,
 * starts it and forwards its Disconnected event as ClientDisconnected. Stop ends the loop, closes
 * the listener and waits briefly for the worker. Changing Port while running restarts the listener
 * on the new port.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.ComponentModel;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace ValreNia
{
    public static class RemotePollTCPListener
    {
        #region Settings
        internal static IsoDateTimeConverter JsonDateConverter = new IsoDateTimeConverter();
        public static IPAddress BindAddress = IPAddress.Any;
        #endregion

        static TcpListener listener;
        static BackgroundWorker worker = new BackgroundWorker();
        static DoWorkEventHandler workHandler = new DoWorkEventHandler(Listen);
        static bool isRunning = false;
        static bool isShutdown = false;
        static DateTime lastOutput = DateTime.Now;
        static DateTime lastInput = DateTime.Now;
        internal static int PING_INTERVAL = 5;
        /// <summary>
        /// Read by RemotePollClient as a number of seconds without input before a connection is
        /// treated as lost.
        /// </summary>
        internal static int PING_TIMEOUT = 1500;
        static ushort _port = 2048;

        public static bool IsRunning
        {
            get { return isRunning; }
            set
            {
                if (value != isRunning)
                {
                    if (value)
                    {
                        Start();
                    }
                    else
                    {
                        Stop();
                    }
                }
            }
        }

        public static ushort Port
        {
            get { return _port; }
            set
            {
                // Changing the port while running restarts the listener on the new port; setting
                // the same value does nothing.
                if (isRunning && _port != value)
                {
                    Stop();
                    _port = value;
                    Start();
                }
                else
                {
                    _port = value;
                }
            }
        }

        public static event EventHandler ClientDisconnected;

        public static void Start()
        {
            try
            {
                listener = new TcpListener(BindAddress, Port);
                // A fresh worker is made on every Start because Stop disposes the previous one.
                worker = new BackgroundWorker();
                listener.Start();
                worker.DoWork += workHandler;
                isRunning = true;
                worker.RunWorkerAsync();
            }
            catch (Exception e)
            {
                throw e;
            }

            return;
        }

        public static void Stop()
        {
            // Reset so that the wait below only ends once Listen reports that it has finished.
            isShutdown = false;
            isRunning = false;
            DateTime stopDeadline = DateTime.Now.AddMilliseconds(2000d);
            if (listener != null)
            {
                // Stopping the listener makes a blocked AcceptTcpClient throw, and Listen then
                // sees isRunning as false and exits.
                listener.Stop();
            }
            // Waits at most 2 seconds, checking every 10 ms.
            while (!isShutdown && stopDeadline > DateTime.Now)
            {
                System.Threading.Thread.Sleep(10);
            }
            worker.DoWork -= workHandler;
            worker.Dispose();
        }

        static void Listen(object sender, DoWorkEventArgs args)
        {
            while (isRunning)
            {
                try
                {
                    // Blocks until a peer connects; each connection gets its own RemotePollClient
                    // and worker.
                    RemotePollClient client = new RemotePollClient(listener.AcceptTcpClient());
                    client.Disconnected += Client_Disconnected;
                    client.Start();
                }
                catch (Exception) { }

                // The errors swallowed above, including those from Stop, are followed by a 100 ms
                // pause before the loop checks isRunning again.
                System.Threading.Thread.Sleep(100);
            }
            isShutdown = true;
        }

        /// <summary>
        /// Runs on the client's worker thread; exceptions thrown by ClientDisconnected handlers are
        /// swallowed.
        /// </summary>
        private static void Client_Disconnected(object sender, EventArgs e)
        {
            try
            {
                if (ClientDisconnected != null)
                {
                    ClientDisconnected(sender, e);
                }
            }
            catch (Exception) { }
        }
    }
}

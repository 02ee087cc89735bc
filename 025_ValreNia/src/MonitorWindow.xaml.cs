/*
 * Shows one reused window listing the remote poll clients. DisplayMonitor, HideMonitor and
 * ShutdownMonitor share a single lazily created instance: hiding keeps that instance, and shutting
 * down closes it and drops it. While the window is visible, a one-second timer calls
 * UpdateClients. UpdateClients merges RemotePollServer.Clients into a view list keyed by client
 * Id, sorts the list, and updates the count labels and the list box.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;

namespace ValreNia
{
    public class RemotePollClientList
    {
        private List<RemotePollClient> _clients = new List<RemotePollClient>();
        public List<RemotePollClient> Clients { get { return _clients; } set { _clients = value; } }
    }

    public class MonitorWindowView
    {
        private RemotePollClientList _clientList = new RemotePollClientList();
        public RemotePollClientList ClientList { get { return _clientList; } set { _clientList = value; } }
    }

    /// <summary>
    /// Interaction logic for MonitorWindow.xaml
    /// </summary>
    public partial class MonitorWindow : Window
    {
        /// <summary>
        /// Orders rows by Status in the enum's declaration order, with Description breaking ties
        /// between clients of the same status.
        /// </summary>
        public class RemotePollClientSorter : IComparer<RemotePollClient>
        {
            public int Compare(RemotePollClient x, RemotePollClient y)
            {
                if (x.Status != y.Status)
                {
                    return x.Status.CompareTo(y.Status);
                }
                return x.Description.CompareTo(y.Description);
            }
        }

        DispatcherTimer dispatcherTimer;
        private static MonitorWindow instance = null;

        public static void DisplayMonitor()
        {
            // Records that the monitor has been shown so that RemotePollServer.StopServer knows to
            // close it.
            RemotePollServer.monitorShown = true;
            if (instance == null)
            {
                instance = new MonitorWindow();
            }
            instance.Show();
        }

        public static void HideMonitor()
        {
            if (instance != null)
            {
                instance.Hide();
            }
        }

        public static void ShutdownMonitor()
        {
            if (instance != null)
            {
                instance.Close();
                // Clearing the reference makes the next DisplayMonitor build a new window rather
                // than reuse the closed one.
                instance = null;
            }
        }

        MonitorWindowView myView = new MonitorWindowView();
        /// <summary>
        /// Maps each client Id to the object currently listed for it, so a reconnect under the same
        /// Id replaces the old row instead of adding a second one.
        /// </summary>
        SortedList<string, RemotePollClient> clientLookup = new SortedList<string, RemotePollClient>();

        MonitorWindow()
        {
            // Set before InitializeComponent so that bindings created from the XAML resolve
            // against myView.
            DataContext = myView;
            InitializeComponent();

            dispatcherTimer = new DispatcherTimer();
            dispatcherTimer.Tick += new EventHandler(dispatcherTimer_Tick);
            dispatcherTimer.Interval = new TimeSpan(0, 0, 1);

            // The timer is only started by Window_IsVisibleChanged, so the list is filled once
            // here before the first tick.
            UpdateClients();
        }

        void dispatcherTimer_Tick(object sender, EventArgs e)
        {
            UpdateClients();
        }

        public void UpdateClients()
        {
            // Rows are added or replaced but never removed, so clients that have left the active
            // list stay in the view.
            foreach (RemotePollClient client in RemotePollServer.Clients)
            {
                if (!string.IsNullOrEmpty(client.Id))
                {
                    if (clientLookup.ContainsKey(client.Id))
                    {
                        if (clientLookup[client.Id] != client)
                        {
                            myView.ClientList.Clients.Remove(clientLookup[client.Id]);
                            clientLookup[client.Id] = client;
                            myView.ClientList.Clients.Add(client);
                        }
                    }
                    else
                    {
                        clientLookup.Add(client.Id, client);
                        myView.ClientList.Clients.Add(client);
                    }
                }
            }
            
            myView.ClientList.Clients.Sort(new RemotePollClientSorter());
            lblConnected.Content = string.Format(Translations.ConnectedX,string.Empty,RemotePollServer.Clients.Count);
            // Rows that are no longer active count as disconnected: for example, 5 listed rows
            // with 3 active clients shows 2.
            lblDisconnected.Content = string.Format(Translations.DisconnectedX, string.Empty, myView.ClientList.Clients.Count - RemotePollServer.Clients.Count);
            // List<T> raises no change notifications, so the list box is refreshed by hand after
            // the in-place edits and the sort.
            lstClients.Items.Refresh();
        }


        private void btnClose_Click(object sender, RoutedEventArgs e)
        {
            Hide();
        }


        /// <summary>
        /// Runs the timer only while the window is shown, so a hidden monitor does no polling.
        /// </summary>
        private void Window_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if (IsVisible)
            {
                dispatcherTimer.Start();
            }
            else
            {
                dispatcherTimer.Stop();
            }
        }
    }
}

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading;

namespace EvdeVio {
    /// <summary>
    /// Manages access to USB devices.
    /// </summary>
    public static class PriteRo {
        /// <summary>
        /// When set, provides the target object for asynchronous event
        /// invocation.
        /// </summary>
        internal static ISynchronizeInvoke SyncObject;

        /// <summary>
        /// Occurs when a feature output event (data coming from host to device)
        /// is detected by the device driver.
        /// </summary>
        public static event OutputHandler Output;

        /// <summary>
        /// Occurs when a feature input event (data coming from device to host)
        /// is detected by the device driver.
        /// </summary>
        public static event InputHandler Input;

        /// <summary>
        /// Occurs when a feature output event occurs that was not initiated
        /// by one of the well-known protocols.
        /// </summary>
        public static event GarbageHandler Garbage;

		// List of device type constraints that ALL device functions must use.
		internal static Tuple<int, int> PULSE_DEVICE_ID = new Tuple<int, int>(0x78C, 0x700);

		// List of existing devices that are unavailable.
		internal static List<Receiver> existingReceivers = new System.Collections.Generic.List<Receiver>();

		/// <summary>
		/// Initializes the device library to support the creation of event
		/// handlers.
		/// </summary>
		public static void Initialize(ISynchronizeInvoke syncObject) {
            // Passing null makes all later events run synchronously on the raising thread. A later
            // call replaces the previous object.
            PriteRo.SyncObject = syncObject;
        }

        /// <summary>
        /// Returns a list containing pulse receivers that are not shared.
        /// </summary>
        public static List<PulseReceiver> GetPulseReceivers() {
            // Get a result set.
            var result = new List<PulseReceiver>();

            // Create a type filter.
            var deviceTypes = new List<Tuple<int, int>>();
            // Only devices with this single vendor and product id pair are enumerated.
            deviceTypes.Add(PULSE_DEVICE_ID);

            // Check each matching device, creating the response receiver as necessary.
            foreach (var hidDevice in HidDevices.Enumerate(deviceTypes)) {
                // Null means the device could not be opened or did not answer the protocol. Such
                // devices are left out of the result.
                var receiver = TryCreatePulseReceiver(hidDevice);
                if (receiver != null)
                    result.Add(receiver);
            }
            // Empty when no matching device is attached or none could be claimed.
            return result;
        }

        //------------------------------------------------------------
        // USB HID Functionality
        //------------------------------------------------------------

        private static PulseReceiver TryCreatePulseReceiver(HidDevice hidDevice) {

			// Define the result.
			PulseReceiver result = null;

            // Open the device using overlapped I/O.
            hidDevice.OpenDevice(DeviceMode.Overlapped, DeviceMode.Overlapped, ShareMode.Exclusive);
            // An exclusive open fails while any other handle to the device is held, so devices
            // already in use are skipped and null is returned.
            if (hidDevice.IsOpen) {
                // Let the protocol figure out if the device is mapped to it.
                var pulseProtocol = PulseProtocol.TryCreate(hidDevice);

                // Return the result based on whether the protocol was able to identify the device.
                if (pulseProtocol != null){
                    // The receiver keeps the open handle. It is not closed on this path.
                    result = new PulseReceiver(hidDevice, pulseProtocol);
				}
                else {
                    // Closing here releases the exclusive handle on a device the protocol
                    // rejected, so other programs can still open it.
                    hidDevice.CloseDevice();
                }
            }
            return result;
        }

        //------------------------------------------------------------
        // Event Handling
        //------------------------------------------------------------

        internal static void RaiseInput(byte[] data) {
            // With a sync object set, BeginInvoke queues the handlers on that object's thread and
            // returns without waiting. The same array reaches them later, so the caller should not
            // change it afterwards. Without a sync object, handlers run synchronously on the
            // calling thread.
            if (Input != null) {
                if (PriteRo.SyncObject != null)
                    PriteRo.SyncObject.BeginInvoke(Input, new object[] { data });
                else
                    Input(data);
            }
        }

        /// <summary>
        /// Same dispatch rule as RaiseInput: queued through the sync object when one is set,
        /// otherwise run inline.
        /// </summary>
        internal static void RaiseOutput(byte[] data) {
            if (Output != null) {
                if (PriteRo.SyncObject != null)
                    PriteRo.SyncObject.BeginInvoke(Output, new object[] { data });
                else
                    Output(data);
            }
        }

        /// <summary>
        /// Same dispatch rule as RaiseInput, for data no known protocol produced.
        /// </summary>
        internal static void RaiseGarbage(byte[] data) {
            if (Garbage != null) {
                if (PriteRo.SyncObject != null)
                    PriteRo.SyncObject.BeginInvoke(Garbage, new object[] { data });
                else
                    Garbage(data);
            }
        }
    }

    // Supports response card insertion.
    public class UserInformationEventArgs : ResponseCardEventArgs {
        public string FirstName;
        public string LastName;
        public string UserId;
    }

    // Defines the I/O mode used to open a device.
    public enum DeviceMode {
        /// <summary>
        /// The numeric values are relied on by whatever converts this mode for the open call, so
        /// keep them fixed.
        /// </summary>
        NonOverlapped = 0,
        Overlapped = 1
    }

    public delegate void FeedbackHandler(FeedbackEventArgs e);
    public delegate void GarbageHandler(byte[] data);

    // Defines the contract with concrete receiver implementations.
    interface IProtocol {
        /// <summary>
        /// Raised by the protocol when a response arrives from a card.
        /// </summary>
        event ResponseReceivedHandler Response;
        event FeedbackHandler Feedback;
        event UserInformationHandler UserInformation;

        //------------------------------------------------------------
        // Device Properties
        //------------------------------------------------------------

        string DeviceId { get; }
        string Model { get; }
        string Version { get; }

        //------------------------------------------------------------
        // Response Cards
        //------------------------------------------------------------

        void StartBackgroundReading();
        void StopBackgroundReading();

        //------------------------------------------------------------
        // Timing Devices
        //------------------------------------------------------------

        bool StartPollingMode(PollMode mode);
        bool EndPolling();

        //------------------------------------------------------------
        // Pulse Receiver
        //------------------------------------------------------------

        bool StartTestMode(TestDefinition test);
    }

    public delegate void InputHandler(byte[] data);
    public delegate void InsertedEventHandler();
    public delegate void OutputHandler(byte[] data);
    public delegate void ReadCallback(HidDeviceData data);
    public delegate void RemovedEventHandler();
    public delegate void ResponseReceivedHandler(ResponseEventArgs e);
    [Flags]
    public enum ShareMode {
        /// <summary>
        /// Zero means no sharing, so Exclusive cannot be combined with the other flags. ShareRead |
        /// ShareWrite gives 3.
        /// </summary>
        Exclusive = 0,
        ShareRead = 1,
        ShareWrite = 2
    }
    public delegate void UserInformationHandler(UserInformationEventArgs e);
    public delegate void WriteCallback(bool success);
}

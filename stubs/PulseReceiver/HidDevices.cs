// Stand-in for the USB HID layer under the pulse receiver library (HidDevices, HidDevice, HidDeviceData) and for the receivers on it: a test or a run plugs a StandInHidDevice in here.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace EvdeVio
{
    public static class HidDevices
    {
        private static readonly List<StandInHidDevice> plugged = new List<StandInHidDevice>();

        public static StandInHidDevice Plug(StandInHidDevice device) { lock (plugged) plugged.Add(device); return device; }

        internal static void Remove(StandInHidDevice device) { lock (plugged) plugged.Remove(device); }

        internal static bool Contains(StandInHidDevice device) { lock (plugged) return plugged.Contains(device); }

        /// <summary>A fresh handle for each plugged device whose vendor/product pair is in the list.</summary>
        public static IEnumerable<HidDevice> Enumerate(List<Tuple<int, int>> deviceTypes)
        {
            lock (plugged)
                return plugged.Where(d => deviceTypes.Any(t => t.Item1 == d.VendorId && t.Item2 == d.ProductId)).Select(d => new HidDevice(d)).ToList();
        }
    }

    /// <summary>One input report as read from the device.</summary>
    public class HidDeviceData
    {
        public readonly byte[] Data;
        public HidDeviceData(byte[] data) { Data = data; }
    }

    /// <summary>A handle on a plugged device.</summary>
    public class HidDevice
    {
        internal readonly StandInHidDevice Device;
        private ShareMode share;
        private ReadCallback reader;

        public event RemovedEventHandler Removed;

        internal HidDevice(StandInHidDevice device) { Device = device; }

        public bool IsOpen { get; private set; }
        public string SerialNumber { get { return Device.SerialNumber; } }
        public string FirmwareVersion { get { return Device.FirmwareVersion; } }

        /// <summary>Opens the handle; an exclusive open fails while any other handle holds the device, and any open fails while an exclusive one does.</summary>
        public void OpenDevice(DeviceMode readMode, DeviceMode writeMode, ShareMode shareMode)
        {
            lock (Device.Handles)
            {
                if (IsOpen || !Device.IsPlugged) return;
                if (Device.Handles.Count > 0 && (shareMode == ShareMode.Exclusive || Device.Handles.Any(h => h.share == ShareMode.Exclusive))) return;
                share = shareMode;
                Device.Handles.Add(this);
                IsOpen = true;
            }
        }

        public void CloseDevice()
        {
            lock (Device.Handles) Device.Handles.Remove(this);
            IsOpen = false;
            reader = null;
        }

        public bool Write(byte[] report)
        {
            if (!IsOpen) return false;
            lock (Device.Written) Device.Written.Add(report);
            return true;
        }

        /// <summary>Hands every input report from now on to the callback, until StopReading.</summary>
        public void StartReading(ReadCallback callback) { reader = callback; }
        public void StopReading() { reader = null; }

        internal void Receive(byte[] report) { var r = reader; if (IsOpen && r != null) r(new HidDeviceData(report)); }

        internal void Unplugged()
        {
            IsOpen = false;
            var h = Removed;
            if (h != null) h();
        }
    }

    /// <summary>A plugged-in receiver: what a test sets up and the keypad data it sends.</summary>
    public class StandInHidDevice
    {
        public readonly int VendorId, ProductId;
        public readonly string SerialNumber;
        /// <summary>Null for a device that does not speak the pulse protocol.</summary>
        public readonly string FirmwareVersion;
        public readonly List<byte[]> Written = new List<byte[]>();
        internal readonly List<HidDevice> Handles = new List<HidDevice>();

        public StandInHidDevice(int vendorId, int productId, string serialNumber, string firmwareVersion)
        {
            VendorId = vendorId; ProductId = productId; SerialNumber = serialNumber; FirmwareVersion = firmwareVersion;
        }

        public bool IsPlugged { get { return HidDevices.Contains(this); } }

        /// <summary>Sends an input report to every open handle.</summary>
        public void Inject(byte[] report)
        {
            List<HidDevice> open;
            lock (Handles) open = Handles.ToList();
            foreach (var h in open) h.Receive(report);
        }

        /// <summary>A clicker's answer: R (or M for a multi-response) TAB question TAB clicker ID TAB answer.</summary>
        public void Respond(string deviceId, string response, int question = 0, bool multiResponse = false)
        {
            Inject(Report(multiResponse ? "M" : "R", question.ToString(), deviceId, response));
        }

        public void SendFeedback(string deviceId, string feedback) { Inject(Report("F", deviceId, feedback)); }

        public void InsertCard(string deviceId, string firstName, string lastName, string userId) { Inject(Report("U", deviceId, firstName, lastName, userId)); }

        public void Unplug()
        {
            HidDevices.Remove(this);
            List<HidDevice> open;
            lock (Handles) { open = Handles.ToList(); Handles.Clear(); }
            foreach (var h in open) h.Unplugged();
        }

        internal static byte[] Report(params string[] fields) { return Encoding.ASCII.GetBytes(string.Join("\t", fields)); }
    }
}

// Stand-in for an FTDI USB serial receiver (RF/IR/LR receivers, the RCAW unit): a test or a run plugs one in here.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace FTDI
{
    public class FTDevice
    {
        private static readonly List<FTDevice> plugged = new List<FTDevice>();
        private readonly Queue<byte[]> rx = new Queue<byte[]>();
        private readonly Dictionary<string, byte[][]> replies = new Dictionary<string, byte[][]>();

        public string Description, SerialNumber, UserArea, Manufacturer = "FTDI";
        public int LocationId, BaudRate;
        public bool AckCommands = true;
        public readonly List<byte[]> Written = new List<byte[]>();
        public bool IsOpen { get; internal set; }

        public FTDevice(string description, string serialNumber, string userArea, int locationId = 0)
        {
            Description = description; SerialNumber = serialNumber; UserArea = userArea; LocationId = locationId;
        }

        public static List<FTDevice> Plugged { get { lock (plugged) return plugged.ToList(); } }
        public static FTDevice Plug(FTDevice device) { lock (plugged) plugged.Add(device); return device; }
        public static void Unplug(FTDevice device) { lock (plugged) plugged.Remove(device); device.IsOpen = false; }
        public bool IsPlugged { get { lock (plugged) return plugged.Contains(this); } }

        /// <summary>The frames the device sends each time the host writes exactly this command.</summary>
        public void Reply(byte[] command, params byte[][] frames) { lock (rx) replies[Key(command)] = frames; }

        /// <summary>Data the device sends on its own (key presses, test frames).</summary>
        public void Inject(byte[] frame) { lock (rx) rx.Enqueue(frame); }

        /// <summary>A keypad press as the receiver reports it: STX 'k' length, keypad ID, key, ETX.</summary>
        public void PressKey(string deviceId, char key)
        {
            Inject(new byte[] { 2, (byte)'k', 11 }.Concat(Encoding.ASCII.GetBytes(deviceId.PadLeft(6, '0'))).Concat(new byte[] { (byte)key, 3 }).ToArray());
        }

        internal void Write(byte[] data)
        {
            lock (rx)
            {
                Written.Add(data);
                if (AckCommands) rx.Enqueue(new byte[] { 6 });
                byte[][] frames;
                if (replies.TryGetValue(Key(data), out frames)) foreach (var f in frames) rx.Enqueue(f);
            }
        }

        internal int Available { get { lock (rx) return rx.Sum(c => c.Length); } }

        internal byte[] ReadChunk() { lock (rx) return rx.Count > 0 ? rx.Dequeue() : new byte[0]; }

        /// <summary>Reads up to count bytes across the queued frames, as a serial stream does.</summary>
        internal byte[] Read(int count)
        {
            lock (rx)
            {
                var result = new List<byte>();
                while (result.Count < count && rx.Count > 0)
                {
                    var c = rx.Dequeue();
                    int take = Math.Min(c.Length, count - result.Count);
                    result.AddRange(c.Take(take));
                    if (take < c.Length)
                    {
                        var others = rx.ToArray();
                        rx.Clear();
                        rx.Enqueue(c.Skip(take).ToArray());
                        foreach (var o in others) rx.Enqueue(o);
                    }
                }
                return result.ToArray();
            }
        }

        internal void Purge() { lock (rx) rx.Clear(); }

        private static string Key(byte[] b) { return BitConverter.ToString(b); }
    }
}

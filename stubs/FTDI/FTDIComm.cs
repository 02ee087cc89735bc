// Stand-in for the FTDI.FTDIComm serial wrapper over the D2XX driver: talks to a plugged-in FTDevice.
namespace FTDI
{
    /// <summary>The EEPROM fields of a device.</summary>
    public class FTData
    {
        public string Description, SerialNumber;
    }

    public class FTDIComm
    {
        private FTDevice device;
        private int baudRate;

        public int ReadTimeout, WriteTimeout;
        public short FlowControl;

        public int BaudRate
        {
            get { return baudRate; }
            set { baudRate = value; if (device != null) device.BaudRate = value; }
        }

        /// <summary>Opens the first plugged device no one holds open.</summary>
        public bool Open() { return Open(FTDevice.Plugged.Find(d => !d.IsOpen)); }

        public bool Open(int locationId) { return Open(FTDevice.Plugged.Find(d => d.LocationId == locationId && !d.IsOpen)); }

        private bool Open(FTDevice d)
        {
            if (d == null) return false;
            Close();
            lock (d)
            {
                if (d.IsOpen) return false;
                d.IsOpen = true;
            }
            device = d;
            device.BaudRate = baudRate;
            return true;
        }

        public void Close()
        {
            if (device != null) device.IsOpen = false;
            device = null;
        }

        public bool CyclePort()
        {
            var d = device;
            Close();
            return d != null && d.IsPlugged && Open(d);
        }

        private bool Ready { get { return device != null && device.IsPlugged; } }

        /// <summary>Sends a command frame and waits for the device's ACK.</summary>
        public bool SendCommand(byte[] command, int length)
        {
            if (!Send(command, length)) return false;
            var ack = device.ReadChunk();
            return ack.Length == 1 && ack[0] == 6;
        }

        /// <summary>Takes the next frame the device sent, up to length bytes.</summary>
        public bool GetResponse(ref byte[] buffer, int length, ref int received)
        {
            received = 0;
            if (!Ready) return false;
            var frame = device.ReadChunk();
            received = System.Math.Min(System.Math.Min(frame.Length, length), buffer.Length);
            System.Array.Copy(frame, buffer, received);
            return received > 0;
        }

        public bool Send(byte[] buffer, int length)
        {
            if (!Ready) return false;
            var data = new byte[length];
            System.Array.Copy(buffer, data, length);
            device.Write(data);
            return true;
        }

        public int Receive(ref byte[] buffer, int length, ref int bytesRead)
        {
            bytesRead = 0;
            if (!Ready) return 1;
            var data = device.Read(System.Math.Min(length, buffer.Length));
            data.CopyTo(buffer, 0);
            bytesRead = data.Length;
            return 0;
        }

        public void PurgeRX() { if (Ready) device.Purge(); }

        public void SetFlowControl(short value) { FlowControl = value; }

        public bool ReadEEProm(ref FTData data)
        {
            if (!Ready) return false;
            data = new FTData { Description = device.Description, SerialNumber = device.SerialNumber };
            return true;
        }

        public bool ProgramEEProm(ref FTData data)
        {
            if (!Ready || data == null) return false;
            device.Description = data.Description;
            device.SerialNumber = data.SerialNumber;
            return true;
        }

        public bool ReadEEUserArea(ref string data)
        {
            if (!Ready) return false;
            data = device.UserArea;
            return true;
        }

        public bool WriteEEUserArea(string data)
        {
            if (!Ready) return false;
            device.UserArea = data;
            return true;
        }

        public bool DeviceRemoved() { return device != null && !device.IsPlugged; }
    }
}

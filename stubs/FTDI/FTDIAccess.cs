// Stand-in for the FTDIAccess declarations over the FTDI D2XX driver (ftd2xx.dll) and the kernel32 event calls: the FT_* calls work on the plugged-in FTDevice list.
using System.Collections.Generic;
using System.Threading;
using FTDI;

[Microsoft.VisualBasic.CompilerServices.StandardModule]
public static class FTDIAccess
{
    public const int FT_OK = 0;
    private const int FT_INVALID_HANDLE = 1, FT_DEVICE_NOT_FOUND = 2, FT_DEVICE_NOT_OPENED = 3;
    public const int FT_PURGE_RX = 1, FT_PURGE_TX = 2;
    public static int FT_Status;
    public static string FT_Description;

    public struct FT_PROGRAM_DATA
    {
        public int Signature1, Signature2, Version;
    }

    private static readonly Dictionary<int, FTDevice> handles = new Dictionary<int, FTDevice>();
    private static readonly List<EventWaitHandle> events = new List<EventWaitHandle>();
    private static int nextHandle = 1;

    public static int FT_GetNumberOfDevices(ref int count, string unused, int flags)
    {
        count = FTDevice.Plugged.Count;
        return FT_OK;
    }

    /// <summary>Writes the description, NUL-terminated, into the caller's buffer.</summary>
    public static int FT_GetDeviceString(int index, ref string buffer, int flags)
    {
        var all = FTDevice.Plugged;
        if (index < 0 || index >= all.Count) return FT_DEVICE_NOT_FOUND;
        buffer = Fill(all[index].Description, buffer);
        return FT_OK;
    }

    public static int FT_OpenByIndex(int index, ref int handle)
    {
        var all = FTDevice.Plugged;
        return index >= 0 && index < all.Count ? Open(all[index], ref handle) : FT_DEVICE_NOT_FOUND;
    }

    public static int FT_OpenByDescription(string description, int flags, ref int handle)
    {
        var d = FTDevice.Plugged.Find(x => x.Description == description);
        return d == null ? FT_DEVICE_NOT_FOUND : Open(d, ref handle);
    }

    private static int Open(FTDevice d, ref int handle)
    {
        lock (handles)
        {
            if (d.IsOpen) return FT_DEVICE_NOT_OPENED;
            d.IsOpen = true;
            handle = nextHandle++;
            handles[handle] = d;
            return FT_OK;
        }
    }

    private static FTDevice Device(int handle)
    {
        lock (handles)
        {
            FTDevice d;
            return handles.TryGetValue(handle, out d) && d.IsOpen && d.IsPlugged ? d : null;
        }
    }

    public static int FT_Close(int handle)
    {
        lock (handles)
        {
            FTDevice d;
            if (!handles.TryGetValue(handle, out d)) return FT_INVALID_HANDLE;
            handles.Remove(handle);
            d.IsOpen = false;
            // What the driver had received and no one read goes with the handle.
            d.Purge();
            return FT_OK;
        }
    }

    /// <summary>EEPROM strings in the order manufacturer, manufacturer ID, description, serial number.</summary>
    public static int FT_EE_ReadEx(int handle, ref FT_PROGRAM_DATA data, ref string manufacturer, ref string manufacturerId, ref string description, ref string serialNumber)
    {
        var d = Device(handle);
        if (d == null) return FT_INVALID_HANDLE;
        // Here the manufacturer ID is cut from the manufacturer string and data is left untouched,
        // while the D2XX call reads both from the EEPROM.
        manufacturer = d.Manufacturer; manufacturerId = d.Manufacturer.Substring(0, 2);
        description = d.Description; serialNumber = d.SerialNumber;
        return FT_OK;
    }

    public static int FT_EE_UARead(int handle, ref string buffer, int length, ref int read)
    {
        var d = Device(handle);
        if (d == null) return FT_INVALID_HANDLE;
        var ua = d.UserArea.Length > length ? d.UserArea.Substring(0, length) : d.UserArea;
        buffer = Fill(ua, buffer);
        read = ua.Length;
        return FT_OK;
    }

    /// <summary>
    /// FT_ResetDevice only checks the handle here, while the D2XX driver resets the device; the
    /// next two calls also ignore word length, stop bits, parity and both timeouts, which the
    /// driver applies to the port.
    /// </summary>
    public static int FT_ResetDevice(int handle) { return Device(handle) == null ? FT_INVALID_HANDLE : FT_OK; }
    public static int FT_SetDataCharacteristics(int handle, int wordLength, int stopBits, int parity) { return FT_ResetDevice(handle); }
    public static int FT_SetTimeouts(int handle, int readTimeout, int writeTimeout) { return FT_ResetDevice(handle); }

    public static int FT_SetBaudRate(int handle, int rate)
    {
        var d = Device(handle);
        if (d == null) return FT_INVALID_HANDLE;
        d.BaudRate = rate;
        return FT_OK;
    }

    public static int FT_Purge(int handle, int mask)
    {
        var d = Device(handle);
        if (d == null) return FT_INVALID_HANDLE;
        if ((mask & FT_PURGE_RX) != 0) d.Purge();
        return FT_OK;
    }

    /// <summary>buffer is the first element of the caller's array; length bytes from there are sent.</summary>
    public static unsafe int FT_Write_Bytes(int handle, ref byte buffer, int length, ref int written)
    {
        var d = Device(handle);
        written = 0;
        if (d == null) return FT_INVALID_HANDLE;
        var data = new byte[length];
        fixed (byte* p = &buffer) for (int i = 0; i < length; i++) data[i] = p[i];
        d.Write(data);
        written = length;
        return FT_OK;
    }

    /// <summary>Reads what the device has sent, up to length bytes, into the caller's array from buffer on.</summary>
    public static unsafe int FT_Read_Bytes(int handle, ref byte buffer, int length, ref int read)
    {
        var d = Device(handle);
        read = 0;
        if (d == null) return FT_INVALID_HANDLE;
        // This returns at once with whatever is queued, possibly nothing, while the D2XX read
        // waits for length bytes until the read timeout runs out.
        var data = d.Read(length);
        fixed (byte* p = &buffer) for (int i = 0; i < data.Length; i++) p[i] = data[i];
        read = data.Length;
        return FT_OK;
    }

    public static int FT_GetStatus(int handle, ref int rxBytes, ref int txBytes, ref int eventStatus)
    {
        var d = Device(handle);
        if (d == null) return FT_INVALID_HANDLE;
        // In this stub, txBytes and eventStatus are always 0, while the driver reports pending
        // transmit bytes and event flags.
        rxBytes = d.Available; txBytes = 0; eventStatus = 0;
        return FT_OK;
    }

    public static int CreateEvent(int attributes, int manualReset, int initialState, string name)
    {
        // manualReset and name are ignored, so every event is an unnamed auto-reset event, while
        // kernel32 makes a manual-reset event for a nonzero manualReset.
        lock (events) { events.Add(new AutoResetEvent(initialState != 0)); return events.Count; }
    }

    public static int SetEvent(int handle)
    {
        lock (events) return handle > 0 && handle <= events.Count && events[handle - 1].Set() ? 1 : 0;
    }

    private static string Fill(string value, string buffer)
    {
        var s = value + "\0";
        return buffer != null && buffer.Length > s.Length ? s.PadRight(buffer.Length) : s;
    }
}

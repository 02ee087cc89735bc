using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Threading;

/// <summary>
/// HIDReceiver for reading HID I/O devices
/// </summary>
public partial class HIDReceiver : DalveRix.IHIDReceiver, IDisposable
{
    // Internal members, used for internal purposes, not in the vtable
    // Local variables
    private SortedList<string, PacketData> oLargePackets = new SortedList<string, PacketData>();

    // these are here detect duplicate file sends which is a problem with MF file redirects

    private SortedList<string, DateTime> oLastLargeSend = new SortedList<string, DateTime>();

    // needed to fake DevProdsEx() PIDS
    private int productId;

    private Thread receiveThread;
    // above is received thread, handles sending the special break up message to receiver driver

    bool MessageProcessed;
    // above determines when receiver can send additional messages...
    // this keeps us in small quiet loop when this app is polling
    bool bIsPolling;
    bool updatingFirmware;

    unsafe sbyte* Path;
    bool FirmwareResponse;
    // Status flags
    bool _Connected;
    bool IsConnected;
    bool PasskeySent;
    bool _InMultiAnswerMode;

    // Telegesis reading IntelliWand is nontrivial - so we set up a (small) ring buffer
    int IRBufferCount;
    private byte[] IRBuffer;
    // HID Receiver replies in a static buffer - it's easier to handle the replies if we cache it
    private byte[] CommandResponse;
    // This is the main background processing loop
    Thread MainThread;
    Thread WriteThread;
    // Is threaded, used to bundle WriteFile commands
    // Version - used to determine if extended commands are OK
    double RIVersion;

    // Queue for write message threading
    Queue oMessages;

    void CloseDevice()
    {
        unsafe
        {
            MainThread.Abort();
            Module1.Sleep(100u);
            Module1.CloseHandle(LocalHIDWriteHandle);
            LocalHIDWriteHandle = -1;
            LocalHIDReadHandle = -1;
        }
    }

    public override bool Disconnect()
    {
        return true;
    }

    public override bool Unlock()
    {
        WaitForAck(200);
        WaitingForAck = true;
        return SendEncryptionPasskey();
    }

    public override bool StartPolling()
    {
        bool doPolling;

        // Legacy mode is fixed, and cannot deviate from that used by STX Prox.
        // No commands are sent to the HID receiver driver while in legacy mode.
        doPolling = true;
        if (Legacy == doPolling)
        {
            bIsPolling = true;
            return true;
        }

        EndPolling();
        EnterCommandMode();
        if (RIVersion == 0)
        {
            try
            {
                RIVersion = Convert.ToDouble(Version);
            }
            catch (FormatException)
            {
                RIVersion = 0;
            }
        }

        if (RIVersion > 2.8 && AdvReceiveMode > 0)
        {
            SetPollingMode((byte) AdvReceiveMode, true);
            if (RIVersion > 4.6 && AdvReceiveMode == 97)
            {
                // ST devices send over a report if errors occur in processing an ST packet
                SetPollingMode(148, true);
            }

            SetPollingMode(145, ZeroBased);
            SetPollingMode(146, AllowDuplicates);
        }
        else
        {
            if ((ReceiveMode & 1) != 0)
            {
                SetPollingMode(107, true);
            }

            if ((ReceiveMode & 4) != 0)
            {
                SetPollingMode((byte) 97, true);
                if (RIVersion > 4.6 && AdvReceiveMode == 97)
                {
                    // ST devices send over a report if errors occur in processing an ST packet
                    SetPollingMode(148, true);
                }
            }

            if ((ReceiveMode & 128) != 0)
            {
                SetPollingMode(109, true);
            }

            if ((ReceiveMode & 8) != 0)
            {
                SetPollingMode(109, true);
                _InMultiAnswerMode = true;
            }
            else
            {
                _InMultiAnswerMode = false;
            }
        }

        if ((ReceiveMode & 256) != 0)
        {
            SetPollingMode(116, true);
        }

        if ((ReceiveMode & 32) != 0)
        {
            SetPollingMode(112, true);
        }

        if ((ReceiveMode & 2) != 0)
        {
            SetPollingMode(101, true);
        }

        if ((ReceiveMode & 16) != 0)
        {
            SetPollingMode(113, true);
        }
        else
        {
            SetPollingMode(113, false);
        }

        if ((ReceiveMode & 16) != 0)
        {
            SetPollingMode(128, true);
        }
        else
        {
            SetPollingMode(128, false);
        }

        return EnterDataMode();
    }

    public override unsafe bool ReadResponse(byte* response)
    {
        int iPtr;
        iPtr = 0;
        do
        {
            response[iPtr] = CommandResponse[iPtr];
            ++iPtr;
        }
        while (iPtr < 65);

        return FirmwareResponse;
    }

    // Waits for a System.Threading.Thread sleep to exit as the response was
    // received from the HID receiver driver
    public override void WaitForAck(int Timeout)
    {
        DateTime Now;
        DateTime Finish;

        Finish = DateTime.Now.AddMilliseconds(Timeout);
        Now = DateTime.Now;
        if (Finish > Now)
        {
            while (_WaitingForAck)
            {
                Thread.Sleep(1);
                Now = DateTime.Now;
                if (!(Finish > Now))
                    break;
            }
        }
    }


    public override void AddMessage(byte[] message)
    {
        oMessages.Enqueue(message);
    }

    #region IDisposable Support

    protected virtual void Dispose(bool disposing)
    {
        if (disposing)
        {
            CloseDevice();
        }
    }


    public void Dispose()
    {
        // Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(true);
        GC.SuppressFinalize(this);
    }

    #endregion
}

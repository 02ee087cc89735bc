// Stand-in for the pulse receiver library's receiver side (Receiver, PulseReceiver, PulseProtocol, PollMode, TestDefinition and the event args) over the stand-in HID devices.
using System.Collections.Generic;
using System.Text;

namespace EvdeVio
{
    public class Receiver
    {
        public enum PollingModes
        {
            CorrectHost_ReceiverPoll, SingleResponse_Multi_NoAlpha, SingleResponse_Multi_Alpha, MultiResponse_Multi_NoAlpha, MultiResponse_Multi_Alpha,
            MultiChoice_Spaced_Alpha, MultiChoice_Spaced_Numeric, Multi_Digit_Alpha, Multi_Digit_Numeric, Multi_MultiResp_Alpha,
            Multi_MultiRespCorrect_Alpha, Multi_MultiRespCorrect_Numeric, FillInBlank, Numeric
        }
    }

    public class PollMode
    {
        public Receiver.PollingModes Mode;
        public byte[] Answers = new byte[0];
        public int AllowedAttempts;
        public bool AllowDuplicates;
        public PollMode(Receiver.PollingModes mode) { Mode = mode; }
    }

    /// <summary>A self-paced test: one poll mode per question, in order.</summary>
    public class TestDefinition
    {
        public List<PollMode> questions = new List<PollMode>();
    }

    public class ResponseCardEventArgs : System.EventArgs
    {
        public string DeviceId;
    }

    public class ResponseEventArgs : ResponseCardEventArgs
    {
        public int Question;
        public string Response;
        public bool IsMultiResponse;
    }

    public class FeedbackEventArgs : ResponseCardEventArgs
    {
        public string Feedback;
    }

    /// <summary>The pulse receiver's reports: tab-separated ASCII fields, the first naming the report.</summary>
    public class PulseProtocol : IProtocol
    {
        private readonly HidDevice device;
        private bool polling, testing;

        public event ResponseReceivedHandler Response;
        public event FeedbackHandler Feedback;
        public event UserInformationHandler UserInformation;

        private PulseProtocol(HidDevice device) { this.device = device; }

        /// <summary>Null unless the device reports a pulse firmware version.</summary>
        public static PulseProtocol TryCreate(HidDevice device)
        {
            return string.IsNullOrEmpty(device.FirmwareVersion) ? null : new PulseProtocol(device);
        }

        public string DeviceId { get { return device.SerialNumber; } }
        public string Model { get { return "Pulse"; } }
        public string Version { get { return device.FirmwareVersion; } }

        public void StartBackgroundReading() { device.StartReading(OnReport); }
        public void StopBackgroundReading() { device.StopReading(); }

        public bool StartPollingMode(PollMode mode)
        {
            testing = false;
            polling = Send("P", ((int)mode.Mode).ToString(), Encoding.ASCII.GetString(mode.Answers ?? new byte[0]), mode.AllowedAttempts.ToString(), mode.AllowDuplicates ? "1" : "0");
            return polling;
        }

        public bool StartTestMode(TestDefinition test)
        {
            polling = false;
            testing = Send("T", test.questions.Count.ToString());
            return testing;
        }

        public bool EndPolling()
        {
            polling = testing = false;
            return Send("E");
        }

        internal bool Send(params string[] fields)
        {
            var report = StandInHidDevice.Report(fields);
            if (!device.Write(report)) return false;
            PriteRo.RaiseOutput(report);
            return true;
        }

        /// <summary>Answers count only while a poll or test is open; feedback and card data always pass.</summary>
        private void OnReport(HidDeviceData data)
        {
            PriteRo.RaiseInput(data.Data);
            var f = Encoding.ASCII.GetString(data.Data).Split('\t');
            switch (f[0])
            {
                case "R":
                case "M":
                    if (f.Length < 4 || !(polling || testing)) break;
                    var r = Response;
                    if (r != null) r(new ResponseEventArgs { Question = int.Parse(f[1]), DeviceId = f[2], Response = f[3], IsMultiResponse = f[0] == "M" });
                    break;
                case "F":
                    var fb = Feedback;
                    if (f.Length >= 3 && fb != null) fb(new FeedbackEventArgs { DeviceId = f[1], Feedback = f[2] });
                    break;
                case "U":
                    var u = UserInformation;
                    if (f.Length >= 5 && u != null) u(new UserInformationEventArgs { DeviceId = f[1], FirstName = f[2], LastName = f[3], UserId = f[4] });
                    break;
            }
        }
    }

    public class PulseReceiver : Receiver
    {
        /// <summary>The join code each receiver is set to when it is opened.</summary>
        public static short DefaultJoinCode;

        private readonly HidDevice device;
        private readonly PulseProtocol protocol;
        private short joinCode;

        public event ResponseReceivedHandler Response;
        public event FeedbackHandler Feedback;
        public event UserInformationHandler UserInformation;
        public event RemovedEventHandler Removed;

        internal PulseReceiver(HidDevice device, PulseProtocol protocol)
        {
            this.device = device;
            this.protocol = protocol;
            protocol.Response += e => { var h = Response; if (h != null) h(e); };
            protocol.Feedback += e => { var h = Feedback; if (h != null) h(e); };
            protocol.UserInformation += e => { var h = UserInformation; if (h != null) h(e); };
            device.Removed += () => { var h = Removed; if (h != null) h(); };
            protocol.StartBackgroundReading();
            JoinCode = DefaultJoinCode;
        }

        public string SerialNumber { get { return protocol.DeviceId; } }
        public string FirmwareVersion { get { return protocol.Version; } }

        public short JoinCode
        {
            get { return joinCode; }
            set { if (protocol.Send("J", value.ToString())) joinCode = value; }
        }

        public bool StartPolling(PollMode mode) { return protocol.StartPollingMode(mode); }
        public bool StartTest(TestDefinition test) { return protocol.StartTestMode(test); }
        public bool EndPolling() { return protocol.EndPolling(); }
        public bool ShutdownClickers() { return protocol.Send("S"); }

        public void Close()
        {
            protocol.StopBackgroundReading();
            device.CloseDevice();
        }
    }
}

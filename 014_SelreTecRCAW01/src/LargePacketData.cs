/*
 * Drives a device reached through FTDI.FTDIComm with short framed byte commands and reads its
 * stored polls. RCAW01 is the public entry point. Initialize must run first, then Connect, and
 * most other methods throw until both have run. GetStoredPoll sends one request, then
 * GetLargePacketData gathers a multi-packet reply into a LargePacketData buffer, checks its
 * checksum, and hands the joined string to StoredPoll.FromRawData for parsing. GetAllSessions
 * caches the polls per session in AllSessions, and GetSession serves from that cache until
 * ClearAllSessions drops it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

namespace SelreTec.RCAW_01
{
    #region LargePacketData Class

    /// <summary>
    /// Collects the 16-character payloads of one multi-packet reply in message order and enforces a
    /// total length set by the intro packet.
    /// </summary>
    class LargePacketData
    {
        private string data;
        private string serialNumber;
        private string controlNumber;
        private int msgNumber;
        /// <summary>
        /// Highest number of characters the joined payload may reach. It comes from the hex length
        /// field of the intro packet.
        /// </summary>
        private int length;

        /// <summary>
        /// The expected message number starts at 1 because message 0 is the intro packet, which
        /// only creates this object.
        /// </summary>
        public LargePacketData(string serialNumber, string controlNumber,int length)
        {
            this.serialNumber = serialNumber;
            this.controlNumber = controlNumber;
            this.length = length;
            this.msgNumber = 1;
            this.data = "";
        }

        public string Data { get { return data; } }

        public string SerialNumber { get { return serialNumber; } }

        public string ControlNumber { get { return controlNumber; } }

        /// <summary>
        /// Returns 1 when the payload is accepted and 0 otherwise. A packet whose number is not the
        /// expected one is rejected without being stored, so a duplicate or skipped packet changes
        /// nothing. For example, with length 32, Add(1, 16 chars) and then Add(2, 16 chars) both
        /// return 1 and the expected number becomes 3. A further Add(3, 16 chars) pushes the total
        /// to 48, which is over 32, so it returns 0.
        /// </summary>
        public int Add(int msg, string data)
        {
            int ret = 1;
            //If message number does not equal expected message number, fail
            if (msg != msgNumber)
            {
                ret = 0;
            }
            else
            {
                // The text is appended before the length test, so an oversized packet stays in
                // data and the expected number does not advance.
                this.data += data;
                //If we have extra data, we have failed
                if (this.data.Length > length)
                {
                    ret = 0;
                }
                else
                {
                    msgNumber++;
                }
            }

            return ret;
        }

        /// <summary>
        /// Sums the low byte of every character, wrapping modulo 256. For example, "~~~" is 3 × 126
        /// = 378, which wraps to 122. An empty payload gives 0.
        /// </summary>
        public byte CalculateChecksum()
        {
            byte ret = 0;

            for (int i = 0; i < data.Length; i++)
            {
                // The cast keeps only the low 8 bits of each char, and byte arithmetic wraps
                // without an overflow check.
                ret += (byte)(data[i]);
            }

            return ret;
        }
    }

    #endregion

    #region StoredPoll Class
    /// <summary>
    /// Parsed form of one stored poll: a 10-entry vote count, a session byte, and the serial
    /// numbers behind each entry.
    /// </summary>
    public class StoredPoll
    {
        /// <summary>
        /// Expects 10 count characters, one session character, and then 3 characters per vote, in
        /// entry order. For example, counts [2,0,1,0,...] need 9 further characters: two serials go
        /// to entry 0, entry 1 stays empty, and one serial goes to entry 2. Extra trailing
        /// characters are ignored. A null or short input returns false before anything is set.
        /// Running out of serials returns false after VotesDetail has been partly filled.
        /// VotesDetail is only appended to, so calling this twice on one instance gives 20 lists.
        /// </summary>
        internal bool FromRawData(string rawdata)
        {
            bool ret = false;

            //Need at least the vote summary and the session byte
            if (rawdata == null || rawdata.Length < 11)
            {
                return false;
            }

            //Votesummary = 10 bytes
            for (int i = 0; i < 10; i++)
            {
                // Convert.ToByte(char) throws OverflowException for a character above 255.
                VotesSummary[i] = Convert.ToByte(rawdata[i]);
                ret = true;
            }

            Session = Convert.ToByte(rawdata[10]);

            //Strip off data we already parsed
            string starting_data = rawdata.Substring(11);

            //Iterate through votes
            for (int counter = 0; counter < 10; counter++)
            {
                List<string> snList = new List<string>();

                //Get Votes For this Selection
                int votes = VotesSummary[counter];

                if(votes > 0)
                {
                    // Reads one 3-character serial number per counted vote and strips it off, so
                    // the next vote begins at the start of starting_data.
                    for (int i = 0; i < votes; i++)
                    {
                        //Each serial number takes 3 bytes
                        if (starting_data.Length < 3)
                        {
                            return false;
                        }

                        //Get Serial Number
                        string sNum = ParseSerialNumber(starting_data);
                        //Strip off data we already parsed
                        starting_data = starting_data.Substring(3);

                        snList.Add(sNum);
                    }
                }

                // An empty list is still added for entries with no votes, which keeps
                // VotesDetail[k] aligned with VotesSummary[k].
                VotesDetail.Add(snList);
            }
            return ret;
        }

        /// <summary>
        /// Turns the first three characters into six uppercase hex digits. For example, chars 0x12,
        /// 0xAB and 0x05 give "12AB05". The caller guarantees at least 3 characters.
        /// </summary>
        private string ParseSerialNumber(string data)
        {
            StringBuilder sb = new StringBuilder();

            for (int i = 0; i < 3; i++)
            {
                byte b = Convert.ToByte(data[i]);
                sb.Append(b.ToString("X2"));
            }

            return sb.ToString();
        }

        #region Members
        //Member Vars
        //First 10 Bytes
        public byte[] VotesSummary = new byte[10];
        //Next byte
        public byte Session;
        /// <summary>
        /// One list per summary entry, filled by FromRawData in the same order as VotesSummary.
        /// </summary>
        public List<List<string>> VotesDetail = new List<List<string>>();
        #endregion
    }

    #endregion

    #region RCAW Class

    /// <summary>
    /// Wraps the device link. Each query sends a small frame that begins with 0x02 and ends with
    /// 0x03, then checks the reply by its length and by fixed byte positions. Failures show up as
    /// default return values rather than exceptions, except for the Initialize/Connect guards and
    /// numeric parse errors.
    /// </summary>
    public class RCAW01
    {
        #region Enums

        public enum SessionMode : int
        {
            SessionModeOff = 0,
            SessionModeOn = 1
        }

        #endregion

        #region Member Vars

        /// <summary>
        /// Baud rate for normal command traffic. JumpToBootLoader switches to the second rate.
        /// </summary>
        private const int baudRateStart = 100000;
        private const int baudRateUpdater = 250000;

        /// <summary>
        /// Null until Initialize runs. Methods without a guard dereference it directly.
        /// </summary>
        private FTDI.FTDIComm rcawComms = null;

        private int channel;
        private string serialNumber;
        private string version;
        
        /// <summary>
        /// Index is the session number. Filled by GetAllSessions with lists for sessions 0 to 100.
        /// </summary>
        private List<List<StoredPoll>> AllSessions = new List<List<StoredPoll>>();

        private bool initialized;
        private bool connected;
        /// <summary>
        /// True once GetAllSessions has filled AllSessions. It makes GetSession read the cache
        /// instead of the device.
        /// </summary>
        private bool storedSessions;
        #endregion

        #region Member Methods
        /// <summary>
        /// The key argument is not read. The only work done here is resetting the cached identity
        /// fields and creating the comm object.
        /// </summary>
        public bool Initialize(string key)
        {
            initialized = true;

            serialNumber = "ABCDEF";
            version = "";
            channel = -1;

            rcawComms = new FTDI.FTDIComm();

            return initialized;
        }
        
        public bool CyclePort()
        {
            if(!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if(!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            return rcawComms.CyclePort();
        }
        
        /// <summary>
        /// Opens the port at the start rate and then reads serial number, version and channel in
        /// that order. The 50 ms pauses separate these back-to-back requests. If Open fails, the
        /// cached fields keep their reset values and connected stays false.
        /// </summary>
        public bool Connect()
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }

            serialNumber = "ABCDEF";
            version = "";
            channel = -1;
            
            bool ret = false;

            if (initialized)
            {
                rcawComms.BaudRate = baudRateStart;
                ret = rcawComms.Open();

                if (ret)
                {
                    connected = true;

                    GetSerialNumber();

                    System.Threading.Thread.Sleep(50);

                    GetVersion();

                    System.Threading.Thread.Sleep(50);

                    GetChannel();
                }
            }

            return ret;
        }
        /// <summary>
        /// Same sequence as Connect(), but it opens the device at the given location id and
        /// afterwards turns flow control off.
        /// </summary>
        public bool Connect(int locationId)
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }

            serialNumber = "ABCDEF";
            version = "";
            channel = -1;
            
            bool ret = false;

            if (initialized)
            {
                rcawComms.BaudRate = baudRateStart;
                ret = rcawComms.Open(locationId);

                if (ret)
                {
                    connected = true;

                    GetSerialNumber();

                    System.Threading.Thread.Sleep(50);

                    GetVersion();

                    System.Threading.Thread.Sleep(50);

                    GetChannel();

                    //Set flow control to none
                    SetFlowControl(0);
                }
            }

            return ret;
        }
        
        /// <summary>
        /// Only the initialized guard applies, so calling this while already disconnected still
        /// calls Close.
        /// </summary>
        public void Disconnect()
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }

            rcawComms.Close();
            connected = false;
        }

        /// <summary>
        /// Has no initialized or connected guard, so it requires Initialize to have created
        /// rcawComms. Once the command is sent, every later read and write runs at baudRateUpdater,
        /// until a later Connect sets the start rate again.
        /// </summary>
        public bool JumpToBootLoader()
        {
            bool ret = false;

            //Execute h0 Command
            int length = 4;
            byte[] bootCommand = new byte[length];
            bootCommand[0] = (byte)(0x02);
            bootCommand[1] = (byte)(0x48);	//Command
            bootCommand[2] = (byte)(0x30);	//Checksum
            bootCommand[3] = (byte)(0x03);

            //Send command to RCAW
            if (rcawComms.SendCommand(bootCommand, length))
            {
                //Set Baud Rate
                rcawComms.BaudRate = baudRateUpdater;

                //Allow Time to switch Baud rate
                System.Threading.Thread.Sleep(1000);

                //Clear out Rx Buffer
                rcawComms.PurgeRX();

                // The timeouts are set only after the purge, so leftover bytes from the old rate
                // are discarded before the new settings take effect.
                rcawComms.ReadTimeout = 5000;
                rcawComms.WriteTimeout = 1000;

                ret = true;
            }

            return ret;
        }

        /// <summary>
        /// The pass-throughs from here to ReadBuffer skip the initialized and connected guards.
        /// </summary>
        public void PurgeRX()
        {
            //Purge the RX bufer
            rcawComms.PurgeRX();
        }

        public void SetFlowControl(short value)
        {
            rcawComms.SetFlowControl(value);
        }

        /// <summary>
        /// The buffer is passed by ref but only forwarded to Send.
        /// </summary>
        public bool WriteBuffer(ref byte[] buffer, int length)
        {
            return rcawComms.Send(buffer, length);
        }
        public int ReadBuffer(ref byte[] buffer, int length, ref int bytesread)
        {
            return rcawComms.Receive(ref buffer, length, ref bytesread);
        }

        /// <summary>
        /// Returns -1 unless a full 7-byte reply arrives whose byte 1 echoes the command byte.
        /// </summary>
        public int GetNumberOfStoredPolls()
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            int ret = -1;

            
            int length = 4;
            byte[] RcawCmd = new byte[length];
            RcawCmd[0] = (byte)(0x02);
            RcawCmd[1] = (byte)(0x51);	//Command
            RcawCmd[2] = (byte)(0x31);	//Checksum
            RcawCmd[3] = (byte)(0x03);

            if (rcawComms.SendCommand(RcawCmd, RcawCmd.Length))
            {
                // A fixed 250 ms wait gives the device time to answer before GetResponse reads.
                System.Threading.Thread.Sleep(250);

                byte[] num_polls = new byte[7];

                int receivedLength = 0;

                rcawComms.GetResponse(ref num_polls, num_polls.Length, ref receivedLength);

                if(receivedLength == 7)
                {
                    if(num_polls[1] == (byte)0x51)
                    {
                        StringBuilder sb = new StringBuilder();
                        // Bytes 3 to 5 carry the count as ASCII decimal digits. For example,
                        // '0','1','2' gives "012", which is 12. Non-digit content makes
                        // Convert.ToInt32 throw FormatException.
                        sb.Append(Convert.ToChar(num_polls[3]));
                        sb.Append(Convert.ToChar(num_polls[4]));
                        sb.Append(Convert.ToChar(num_polls[5]));

                        ret = Convert.ToInt32(sb.ToString().Trim());
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Reports On only if the reply text is exactly "On" after trimming. A short reply, a wrong
        /// marker at byte 1, or any other text all give SessionModeOff.
        /// </summary>
        public SessionMode GetSessionMode()
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            SessionMode ret = SessionMode.SessionModeOff;


            int length = 5;
            byte[] RcawCmd = new byte[length];
            RcawCmd[0] = (byte)(0x02);
            RcawCmd[1] = (byte)(0x78);	//Command
            RcawCmd[2] = (byte)(0x31);
            RcawCmd[3] = (byte)(0x2E);
            RcawCmd[4] = (byte)(0x03);

            if (rcawComms.SendCommand(RcawCmd, RcawCmd.Length))
            {
                System.Threading.Thread.Sleep(250);

                byte[] session_mode = new byte[26];

                int receivedLength = 0;

                rcawComms.GetResponse(ref session_mode, session_mode.Length, ref receivedLength);

                // 0x1A is 26, the full reply length. The loop below reads bytes 10 to 24 (0x19 is
                // exclusive), which is 15 characters.
                if (receivedLength == 0x1A)
                {
                    if (session_mode[1] == 0x77)
                    {
                        StringBuilder sb = new StringBuilder();

                        for (int i = 10; i < 0x19; i++)
                        {
                            sb.Append(Convert.ToChar(session_mode[i]));
                        }

                        string mode = sb.ToString().Trim();
                        if (mode == "On")
                        {
                            ret = SessionMode.SessionModeOn;
                        }
                    }
                }
            }

            return ret;
        }
           
        /// <summary>
        /// Succeeds only if an 11-byte reply echoes the command byte at both index 1 and index 9.
        /// Any other reply returns false.
        /// </summary>
        public bool DeleteStoredPolls()
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            bool ret = false;

            int length = 4;
            byte[] RcawCmd = new byte[length];
            RcawCmd[0] = (byte)(0x02);
            RcawCmd[1] = (byte)(0x53);	//Command
            RcawCmd[2] = (byte)(0x31);	//Checksum
            RcawCmd[3] = (byte)(0x03);

            if (rcawComms.SendCommand(RcawCmd, RcawCmd.Length))
            {
                System.Threading.Thread.Sleep(250);

                byte[] data = new byte[11];

                int receivedLength = 0;

                rcawComms.GetResponse(ref data, data.Length, ref receivedLength);

                if(receivedLength == data.Length)
                {
                    if(data[1] == (byte)0x53 && data[9] == (byte)0x53)
                    {
                        ret = true;
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// pollNumber must be 0 to 999 so that its text is exactly three ASCII digits; for example,
        /// 7 becomes "007". storedPoll must be non-null because FromRawData is called on it. When
        /// GetLargePacketData yields null, FromRawData returns false and so does this method.
        /// </summary>
        public bool GetStoredPoll(int pollNumber, ref StoredPoll storedPoll)
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }


            bool ret = false;
            string rawData = "";

            //Setup Command to been sent
            int length = 7;
            string pollNumberText;
            byte[] command = new byte[length];

            command[0] = (byte)(0x02);
            command[1] = (byte)0x52;	//Command
            command[2] = (byte)0x31;	//Subcommand

            //Add Poll Number (3 bytes)
            pollNumberText = pollNumber.ToString("000");
            for (int i = 0; i < pollNumberText.Length; i++)
            {
                command[3 + i] = (byte)pollNumberText[i];
            }

            // Index 6 ends the frame. Byte 0x03 is written after the digit loop, so it also
            // overwrites anything a fourth character put at index 6.
            command[6] = (byte)(0x03);

            if (rcawComms.SendCommand(command, command.Length))
            {
                //If we received some data back, extract info
                rawData = GetLargePacketData();
                if(storedPoll.FromRawData(rawData))
                {
                    ret = true;
                }
            }

            return ret;
        }

        //Get a specific session
        public bool GetSession(int sessionNumber, ref List<StoredPoll> session)
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            bool ret = false;

            // The cached path indexes AllSessions directly, so sessionNumber must lie between 0
            // and 100 or the list indexer throws.
            if (storedSessions)
            {
                // The cached list object itself is returned, so changes the caller makes to it
                // also change the cache.
                session = AllSessions[sessionNumber];
                if(session.Count > 0)
                {
                    ret = true;
                }
                else
                {
                    ret = false;
                }
            }
            else
            {
                // Uncached path: polls are fetched in order 1..polls and matches are appended to
                // the caller's list, which must be non-null. A count of -1 skips the loop.
                int polls = GetNumberOfStoredPolls();

                //Get info for All Polls
                //1-Based Addressing
                for (int i = 1; i <= polls; i++)
                {
                    StoredPoll poll = new StoredPoll();

                    //Get Poll info for pollNumber i
                    if (!GetStoredPoll(i, ref poll))
                    {
                        // A poll that fails to download or parse is skipped rather than ending the
                        // search.
                        continue;
                    }
                    
                    //If we have found polls for our session, we found all of the them, get out
                    if(poll.Session == sessionNumber)
                    {
                        session.Add(poll);
                        ret = true;
                    }
                    else if(poll.Session > sessionNumber)
                    {
                        // Stopping at the first higher session assumes the device stores polls in
                        // ascending session order. A matching poll that comes later would be
                        // missed.
                        break;
                    }
                }
            }

            return ret;
        }

        /// <summary>
        /// Fetches every stored poll once and sorts it into per-session lists. The connection
        /// guards come from the GetNumberOfStoredPolls call, which runs only after AllSessions has
        /// been cleared and refilled with empty lists.
        /// </summary>
        public bool GetAllSessions()
        {
            bool ret = true;

            ClearAllSessions();

            #region Create Empty List of StoredPolls for each session

            // The bound is inclusive, giving 101 lists, for sessions 0 to 100.
            for (int j = 0; j <= 100; j++)
            {
                AllSessions.Add(new List<StoredPoll>());
            }

            #endregion

            #region Now Store Polls in their respective session list

            int polls = GetNumberOfStoredPolls();

            //Get info for All Polls
            //1-Based Addressing
            for (int i = 1; i <= polls; i++)
            {
                StoredPoll poll = new StoredPoll();

                //Get Poll info for pollNumber i
                if (!GetStoredPoll(i, ref poll))
                {
                    // A failed poll marks the overall result false, but the loop goes on so the
                    // remaining polls are still cached.
                    ret = false;
                }
                else if (poll.Session < AllSessions.Count)
                {
                    // Session is a byte, so values 101 to 255 fail the bound check above and are
                    // not stored.
                    AllSessions[poll.Session].Add(poll);
                }
            }

            // Set even when some polls failed, so GetSession serves this cache from now on until
            // ClearAllSessions runs.
            storedSessions = true;

            #endregion

            return ret;
        }
        /// <summary>
        /// Drops the cache so that the next GetSession queries the device again.
        /// </summary>
        public void ClearAllSessions()
        {
            AllSessions.Clear();
            storedSessions = false;
        }

        /// <summary>
        /// Reads packets until a short read or a closer packet ends the loop. Layout: bytes 3 to 8
        /// hold a 6-char serial, bytes 9 and 10 the message number, and from byte 11 either a
        /// 4-char hex length (intro), the checksum at byte 14 (closer), or 16 payload chars (data).
        /// Returns the joined payload, or null if no intro packet was seen.
        /// </summary>
        private string GetLargePacketData()
        {
            LargePacketData largeData = null;

            int msgNumber;
            bool finished = false;
            int receivedLength;
            byte[] received = new byte[28];

            while (!finished)
            {
                receivedLength = 0;

                rcawComms.GetResponse(ref received, received.Length, ref receivedLength);

                //At least 24 bytes
                if (receivedLength >= 24)
                {
                    // Decoded on every packet, but used only when the packet is the intro.
                    string serial = Encoding.ASCII.GetString(received, 3, 6);
                    string control = Encoding.ASCII.GetString(received, 11, 4);

                    char c1 = (char)received[9];
                    char c2 = (char)received[10];
                    // msgNum is bytes 9 and 10 read as a big-endian 16-bit number. For example,
                    // bytes 1 and 2 give 258. Shift binds tighter than |.
                    int msgNum = (short)c1;
                    msgNum = msgNum << 8 | (short)c2;

                    if (received[9] == (byte)(0xFF) && received[10] == (byte)(0xFF))
                    {
                        msgNumber = 65535;
                    }
                    else
                    {
                        // msgNumber reads the same two bytes as a base-100 pair: bytes 1 and 2
                        // give 102, and bytes 0 and 5 give 5. This is the value passed to Add,
                        // while msgNum only selects the packet kind.
                        msgNumber = received[9] * 100 + received[10];
                    }

                    //If Message # is 0, this is the intro packet
                    if (msgNum == 0)
                    {
                        //If at least 24 bytes
                        if (receivedLength >= 24)
                        {
                            //Create Large Data Packet
                            largeData = new LargePacketData(serial, "", Convert.ToInt16(control, 16));
                        }
                    }
                    //If Message number is FFFF, this is the closer packet
                    else if (msgNum == 65535)
                    {
                        //If at least 24 bytes
                        if (receivedLength >= 24)
                        {
                            // On a checksum mismatch the loop continues, so it only stops on a
                            // later matching closer or a short read.
                            byte checksum = received[14];

                            if (largeData != null)
                            {
                                //Checksum Check
                                if (largeData.CalculateChecksum() == checksum)
                                {
                                    finished = true;
                                }
                            }
                            else
                            {
                                // A closer with no intro before it ends the loop, and the method
                                // then returns null.
                                finished = true;
                            }
                        }
                    }
                    //All other times, should be normal data packet
                    else
                    {
                        //If at least 28 bytes
                        if (receivedLength >= 28 && largeData != null)
                        {
                            // The 16 payload bytes at 11 to 26 become one char each, so a data
                            // packet is used only when all 28 bytes arrived.
                            StringBuilder data = new StringBuilder(16);

                            for (int i = 0; i < 16; i++)
                            {
                                data.Append(Convert.ToChar(received[i+11]));
                            }

                            // The result of Add is not checked. A rejected packet still leaves the
                            // expected number in place for the next data packet.
                            largeData.Add(msgNumber, data.ToString());
                        }
                    }
                }
                else
                {
                    //Error...just get out
                    finished = true;
                }
            }

            if (largeData != null)
            {
                return largeData.Data;
            }
            return null;
        }

        /// <summary>
        /// Leaves "n/a" unless a complete 26-byte reply arrives. Chars 10 to 24 are trimmed to form
        /// the serial. Unlike the other queries, the reply's byte 1 is not checked.
        /// </summary>
        private void GetSerialNumber()
        {
            serialNumber = "n/a";

            int length = 5;
            byte[] RcawCmd = new byte[length];
            RcawCmd[0] = (byte)(0x02);
            RcawCmd[1] = (byte)(0x78);	//Command
            RcawCmd[2] = (byte)(0x31);
            RcawCmd[3] = (byte)(0x21);
            RcawCmd[4] = (byte)(0x03);

            if (rcawComms.SendCommand(RcawCmd, RcawCmd.Length))
            {
                byte[] serial = new byte[26];

                int receivedLength = 0;

                rcawComms.GetResponse(ref serial, 26, ref receivedLength);

                if (receivedLength == serial.Length)
                {
                    StringBuilder sb = new StringBuilder();

                    for (int i = 10; i < 25; i++)
                    {
                        sb.Append(Convert.ToChar(serial[i]));
                    }

                    serialNumber = sb.ToString();
                    serialNumber = serialNumber.Trim();
                }
            }
        }
        /// <summary>
        /// Leaves -1 unless a complete 26-byte reply arrives. Its chars 10 to 24 must hold a
        /// decimal number, or Convert.ToInt32 throws FormatException.
        /// </summary>
        private void GetChannel()
        {
            channel = -1;

            //Send get Channel Number

            int length = 5;
            byte[] command = new byte[length];

            command[0] = (byte)(0x02);
            command[1] = (byte)(0x78);	//Command
            command[2] = (byte)(0x31);
            command[3] = (byte)(0x27);
            command[4] = (byte)(0x03);

            if (rcawComms.SendCommand(command, command.Length))
            {
                byte[] response = new byte[26];

                int receivedLength = 0;

                rcawComms.GetResponse(ref response, 26, ref receivedLength);

                if (receivedLength == response.Length)
                {
                    StringBuilder sb = new StringBuilder();

                    for (int i = 10; i < 25; i++)
                    {
                        sb.Append(Convert.ToChar(response[i]));
                    }

                    channel = Convert.ToInt32(sb.ToString().Trim());
                }
            }
        }
        /// <summary>
        /// Leaves "n/a" unless all 7 reply bytes arrive. Bytes 3 to 5 become the trimmed version
        /// text.
        /// </summary>
        private void GetVersion()
        {
            version = "n/a";

            //Command v0
            int length = 4;
            byte[] RcawCmd = new byte[length];
            RcawCmd[0] = (byte)(0x02);
            RcawCmd[1] = (byte)(0x76);	//Command
            RcawCmd[2] = (byte)(0x30);
            RcawCmd[3] = (byte)(0x03);

            //Send command to RCAW
            if (rcawComms.SendCommand(RcawCmd, RcawCmd.Length))
            {
                //read the reply, need 7 bytes
                byte[] ver = new byte[7];
                int receivedLength = 0;

                rcawComms.GetResponse(ref ver, 7,ref receivedLength);

                //only use a complete reply
                if (receivedLength == ver.Length)
                {
                    StringBuilder sb = new StringBuilder();
                    //append the version from the message
                    sb.Append(Convert.ToChar(ver[3]));
                    sb.Append(Convert.ToChar(ver[4]));
                    sb.Append(Convert.ToChar(ver[5]));
                    version = sb.ToString();
                    version = version.Trim();
                }
            }
        }

        /// <summary>
        /// From here to WriteUserArea, each method applies both guards before forwarding to the
        /// matching FTDIComm call.
        /// </summary>
        public bool ReadEEProm(ref FTDI.FTData ftData)
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            return rcawComms.ReadEEProm(ref ftData);
        }
        public bool ProgramEEProm(ref FTDI.FTData ftData)
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            return rcawComms.ProgramEEProm(ref ftData);
        }

        public bool ReadUserArea(ref string data)
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            return rcawComms.ReadEEUserArea(ref data);
        }
        public bool WriteUserArea(string data)
        {
            if (!initialized)
            {
                throw new Exception("RCAW Not Initialized");
            }
            if (!connected)
            {
                throw new Exception("RCAW Not Connected");
            }

            return rcawComms.WriteEEUserArea(data);
        }

        /// <summary>
        /// No guard, so this dereferences rcawComms and requires Initialize to have run.
        /// </summary>
        public bool DeviceRemoved()
        {
            return rcawComms.DeviceRemoved();
        }
        #endregion

        #region Member Properties
        public string Version { get { return version; } }
        /// <summary>
        /// The setter only changes the cached value. Nothing is sent to the device, and the next
        /// Connect resets it.
        /// </summary>
        public int Channel { get { return channel; } set { channel = value; } }
        public string SerialNumber { get { return serialNumber; } }
        #endregion
    }

    #endregion
}
